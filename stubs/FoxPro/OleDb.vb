' Stand-in for the Windows-only Visual FoxPro OLE DB provider (System.Data.OleDb under Mono throws
' NotImplementedException): only the members TouchImport calls, handing the work to the FoxPro engine.
' Compiled as source into TouchImport so that these types win over System.Data's.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Friend ReadOnly Db As FoxPro.Database

        Public Sub New(connectionString As String)
            Db = New FoxPro.Database(connectionString)
        End Sub

        Public Sub Open()
            Db.Open()
        End Sub

        Public Sub Close()
            Db.Close()
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Db.IsOpen, ConnectionState.Open, ConnectionState.Closed)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly sql As String
        Private ReadOnly conn As OleDbConnection

        Public Sub New(cmdText As String, connection As OleDbConnection)
            sql = cmdText
            conn = connection
        End Sub

        ''' <summary>
        ''' This stub has no Parameters collection and always hands the engine an empty argument
        ''' list, unlike the real OleDbCommand.
        ''' </summary>
        Public Function ExecuteNonQuery() As Integer
            Return conn.Db.Execute(sql, New Object() {})
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(conn.Db.Select(sql))
        End Function
    End Class

    ''' <summary>
    ''' Unlike System.Data.OleDb's reader, this one does not implement IDisposable and has no typed
    ''' getters such as GetString.
    ''' </summary>
    Public Class OleDbDataReader
        Private ReadOnly r As FoxPro.Reader

        Friend Sub New(reader As FoxPro.Reader)
            r = reader
        End Sub

        Public Function Read() As Boolean
            Return r.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return r(name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return r(ordinal)
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return r.FieldCount
            End Get
        End Property

        Public Function GetName(ordinal As Integer) As String
            Return r.GetName(ordinal)
        End Function

        Public Sub Close()
            r.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly sql As String
        Private ReadOnly conn As OleDbConnection

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            sql = selectCommandText
            conn = selectConnection
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            Return conn.Db.Fill(dataTable, sql)
        End Function

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Return conn.Db.Fill(dataSet, srcTable, sql)
        End Function
    End Class

End Namespace
