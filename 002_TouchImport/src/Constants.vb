Module Constants

    ''' <summary>
    ''' The default row id of the back-office tables (unit, tax, department, supplier, location).
    ''' Stock lookups that find nothing fall back to it, so a stock record never stores Blank_Guid.
    ''' </summary>
    Public ReadOnly Default_Guid As New Guid("00000001-0001-0001-0001-000000000001")

End Module
