' Stand-in for System.Data.OleDb, which Mono does not implement (and the Jet engine is a Windows
' DLL): only the classes and members the program calls, handing on to SQLite through
' Mono.Data.Sqlite. BrinoRex.vbproj compiles it in only where the platform has no OleDb.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Connection As SqliteConnection

        ''' <summary>
        ''' Takes the Jet connection string as it is; like Jet, a missing file fails on open and is
        ''' not created.
        ''' </summary>
        Public Sub New(ByVal sConnectionString As String)
            Dim sPath As String = Regex.Match(sConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
            Connection = New SqliteConnection("Data Source=" & sPath.Replace("\", "/") & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly _oCommand As SqliteCommand

        Public Sub New(ByVal sCommandText As String, ByVal oConnection As OleDbConnection)
            _oCommand = New SqliteCommand(ToSqlite(sCommandText), oConnection.Connection)
        End Sub

        Public ReadOnly Property Parameters() As SqliteParameterCollection
            Get
                Return _oCommand.Parameters
            End Get
        End Property

        ''' <summary>
        ''' OleDb binds parameters by position, whatever their names, so the names are dropped and
        ''' each value takes the next "?".
        ''' </summary>
        Friend Function Command() As SqliteCommand
            For Each oParameter As SqliteParameter In _oCommand.Parameters
                oParameter.ParameterName = Nothing
            Next
            Return _oCommand
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command().ExecuteReader())
        End Function

        Public Sub Dispose()
            _oCommand.Dispose()
        End Sub

        ''' <summary>
        ''' Jet SQL as the program sends it: "select top n ..." becomes "select ... limit n", and
        ''' Mid and Len become substr and length.
        ''' </summary>
        Private Shared Function ToSqlite(ByVal sSql As String) As String
            Dim oTop As Match = Regex.Match(sSql, "^\s*select\s+top\s+(\d+)\s", RegexOptions.IgnoreCase)
            sSql = Regex.Replace(sSql, "\bMid\(", "substr(", RegexOptions.IgnoreCase)
            sSql = Regex.Replace(sSql, "\bLen\(", "length(", RegexOptions.IgnoreCase)
            If oTop.Success Then
                sSql = "select " & sSql.Substring(oTop.Length) & " limit " & oTop.Groups(1).Value
            End If
            Return sSql
        End Function
    End Class

    ''' <summary>
    ''' What ExecuteReader gives back: the statement has run, and the program reads nothing from it.
    ''' </summary>
    Public Class OleDbDataReader
        Friend Sub New(ByVal oReader As SqliteDataReader)
            oReader.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public ReadOnly SelectCommand As OleDbCommand
        Friend ReadOnly Adapter As New SqliteDataAdapter()

        Public Sub New(ByVal sSelectCommandText As String, ByVal oConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(sSelectCommandText, oConnection)
        End Sub

        Public Function Fill(ByVal oDataSet As DataSet, ByVal sTable As String) As Integer
            Adapter.SelectCommand = SelectCommand.Command()
            Return Adapter.Fill(oDataSet, sTable)
        End Function

        Public Function Update(ByVal oDataSet As DataSet, ByVal sTable As String) As Integer
            Return Adapter.Update(oDataSet, sTable)
        End Function

        Public Sub Dispose()
            Adapter.Dispose()
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Private ReadOnly _oBuilder As SqliteCommandBuilder

        Public Sub New(ByVal oAdapter As OleDbDataAdapter)
            _oBuilder = New SqliteCommandBuilder(oAdapter.Adapter)
        End Sub

        Public Function GetUpdateCommand() As SqliteCommand
            Return _oBuilder.GetUpdateCommand()
        End Function
    End Class
End Namespace
