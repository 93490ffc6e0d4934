''' <summary>
''' The status window of the archive importer (Archive_Importer.FormStatus), used here through the
''' default instance Status. Init does what FormStatus's constructor does, for each run.
''' </summary>
Public Class Status
    Inherits Archive_Importer.FormStatus

    Public Sub Init()
        ListBox1.Items.Clear()
        Add_Item("Importing Beltarix Pos")
        Button1.Visible = False
    End Sub

End Class
