' Replacement for SQL Server Compact's System.Data.SqlServerCe, whose engine is a Windows library.
' It hands the work to SQLite through Mono.Data.Sqlite. Its engine has no password: of the
' connection string it takes the data source alone, turned into this system's path.
Imports System.IO

Public Class SqlCeConnection
    Inherits DbConnection

    Friend Inner As New SqliteConnection
    Private mConnectionString As String = ""

    Public Overrides Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal value As String)
            mConnectionString = value
            Dim builder As New DbConnectionStringBuilder
            builder.ConnectionString = value
            Inner.ConnectionString = "Data Source=" & CStr(builder("Data Source")).Replace("\"c, Path.DirectorySeparatorChar)
        End Set
    End Property

    Public Overrides ReadOnly Property Database() As String
        Get
            Return Inner.Database
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource() As String
        Get
            Return Inner.DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion() As String
        Get
            Return Inner.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State() As ConnectionState
        Get
            Return Inner.State
        End Get
    End Property

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Inner.ChangeDatabase(databaseName)
    End Sub

    Public Overrides Sub Open()
        Inner.Open()
    End Sub

    Public Overrides Sub Close()
        Inner.Close()
    End Sub

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Return Inner.BeginTransaction(isolationLevel)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New SqlCeCommand("", Me)
    End Function
End Class

Public Class SqlCeCommand
    Inherits DbCommand

    Private Inner As New SqliteCommand
    Private mConnection As SqlCeConnection

    Public Sub New()
    End Sub

    Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public Overrides Property CommandText() As String
        Get
            Return Inner.CommandText
        End Get
        Set(ByVal value As String)
            Inner.CommandText = value
        End Set
    End Property

    Public Overrides Property CommandTimeout() As Integer
        Get
            Return Inner.CommandTimeout
        End Get
        Set(ByVal value As Integer)
            Inner.CommandTimeout = value
        End Set
    End Property

    Public Overrides Property CommandType() As CommandType
        Get
            Return Inner.CommandType
        End Get
        Set(ByVal value As CommandType)
            Inner.CommandType = value
        End Set
    End Property

    Public Overrides Property DesignTimeVisible() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Overrides Property UpdatedRowSource() As UpdateRowSource
        Get
            Return Inner.UpdatedRowSource
        End Get
        Set(ByVal value As UpdateRowSource)
            Inner.UpdatedRowSource = value
        End Set
    End Property

    Protected Overrides Property DbConnection() As DbConnection
        Get
            Return mConnection
        End Get
        Set(ByVal value As DbConnection)
            mConnection = CType(value, SqlCeConnection)
            Inner.Connection = If(mConnection Is Nothing, Nothing, mConnection.Inner)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
        Get
            Return Inner.Parameters
        End Get
    End Property

    Protected Overrides Property DbTransaction() As DbTransaction
        Get
            Return Inner.Transaction
        End Get
        Set(ByVal value As DbTransaction)
            Inner.Transaction = CType(value, SqliteTransaction)
        End Set
    End Property

    Public Overrides Sub Cancel()
        Inner.Cancel()
    End Sub

    Public Overrides Sub Prepare()
        Inner.Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return Inner.CreateParameter()
    End Function

    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        Return Inner.ExecuteReader(behavior)
    End Function

    Public Shadows Function ExecuteReader() As SqlCeDataReader
        Return New SqlCeDataReader(Inner.ExecuteReader())
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Return Inner.ExecuteNonQuery()
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Return Inner.ExecuteScalar()
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

''' <summary>
''' Wraps SQLite's reader and offers only Read, GetInt32, Close and Dispose, whereas SQL Server
''' Compact's SqlCeDataReader derives from DbDataReader and has its full set of members.
''' </summary>
Public Class SqlCeDataReader
    Implements IDisposable

    Private Inner As SqliteDataReader

    Friend Sub New(ByVal reader As SqliteDataReader)
        Inner = reader
    End Sub

    Public Function Read() As Boolean
        Return Inner.Read()
    End Function

    ''' <summary>
    ''' Converts whatever the column holds, such as SQLite's 64-bit integers, to Integer, whereas
    ''' SQL Server Compact's GetInt32 does no conversion and throws InvalidCastException when the
    ''' column is not an int.
    ''' </summary>
    Public Function GetInt32(ByVal i As Integer) As Integer
        Return Convert.ToInt32(Inner.GetValue(i))
    End Function

    Public Sub Close()
        Inner.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Inner.Dispose()
    End Sub
End Class

Public Class SqlCeDataAdapter
    Inherits DbDataAdapter

    Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

    Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlCeConnection)
        SelectCommand = New SqlCeCommand(selectCommandText, selectConnection)
    End Sub

    Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
        RaiseEvent RowUpdating(Me, value)
    End Sub
End Class

Public Class SqlCeCommandBuilder
    Inherits DbCommandBuilder

    Public Sub New(ByVal adapter As SqlCeDataAdapter)
        QuotePrefix = "["
        QuoteSuffix = "]"
        DataAdapter = adapter
    End Sub

    Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
    End Sub

    Protected Overloads Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
        Return "@p" & parameterOrdinal
    End Function

    Protected Overloads Overrides Function GetParameterName(ByVal parameterName As String) As String
        Return "@" & parameterName
    End Function

    Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
        Return GetParameterName(parameterOrdinal)
    End Function

    Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
        Dim ce As SqlCeDataAdapter = CType(adapter, SqlCeDataAdapter)
        If adapter Is DataAdapter Then
            RemoveHandler ce.RowUpdating, AddressOf OnRowUpdating
        Else
            AddHandler ce.RowUpdating, AddressOf OnRowUpdating
        End If
    End Sub

    Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
        RowUpdatingHandler(e)
    End Sub
End Class
