''' <summary>
''' The status window of the archive importer (Archive_Importer.FormStatus, which holds Init), used
''' here through the default instance Status.
''' </summary>
Public Class Status
    Inherits Archive_Importer.FormStatus

End Class
