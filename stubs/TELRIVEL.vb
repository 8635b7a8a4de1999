' Stand-in for the maker's library TELRIVEL, which can't be had: only the members that the site
' calls. Sign-in is not rebuilt: the rights granted come from the appSettings key "prawa" of
' web.config. SqlData runs the stored procedures on MariaDB through MySqlConnector.
Namespace TELRIVEL

    Public Class BasePage
        Inherits System.Web.UI.Page

        ''' <summary>Does the user hold the named right ("prawa" in web.config, comma-separated).</summary>
        Public Function SprCredential(ByVal nazwa As String) As Boolean
            Dim prawa As String = System.Configuration.ConfigurationManager.AppSettings("prawa")
            Return prawa IsNot Nothing AndAlso Array.IndexOf(prawa.Split(","c), nazwa) >= 0
        End Function
    End Class

    Public Class BaseControl
        Inherits System.Web.UI.UserControl

        Public Shadows ReadOnly Property Page() As BasePage
            Get
                Return CType(MyBase.Page, BasePage)
            End Get
        End Property
    End Class

    Public Class FunkcjeWeb

        ''' <summary>A request parameter, from the posted form when zFormularza is set, else from
        ''' the query string; domyslna where it is missing.</summary>
        Public Shared Function WezParam(ByVal nazwa As String, ByVal zFormularza As Boolean, ByVal domyslna As Object) As Object
            Dim r As HttpRequest = HttpContext.Current.Request
            Dim v As String = If(zFormularza, r.Form(nazwa), r.QueryString(nazwa))
            Return If(v Is Nothing, domyslna, v)
        End Function

        Public Shared Function WezInt(ByVal v As Object, ByVal domyslna As Integer) As Integer
            Dim i As Integer
            If v Is Nothing OrElse IsDBNull(v) OrElse Not Integer.TryParse(Convert.ToString(v).Trim(), i) Then Return domyslna
            Return i
        End Function

        ''' <summary>The value as text, cut to maxDl characters where maxDl is above 0.</summary>
        Public Shared Function WezStr(ByVal v As Object, ByVal domyslna As String, ByVal maxDl As Integer) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return domyslna
            Dim s As String = Convert.ToString(v)
            If maxDl > 0 AndAlso s.Length > maxDl Then s = s.Substring(0, maxDl)
            Return s
        End Function

        ''' <summary>True/False in any case, or a whole number (not 0 is true).</summary>
        Public Shared Function WezBool(ByVal v As Object, ByVal domyslna As Boolean) As Boolean
            If v Is Nothing OrElse IsDBNull(v) Then Return domyslna
            Dim s As String = Convert.ToString(v).Trim()
            Dim b As Boolean, i As Integer
            If Boolean.TryParse(s, b) Then Return b
            If Integer.TryParse(s, i) Then Return i <> 0
            Return domyslna
        End Function
    End Class

    ''' <summary>One stored procedure call on the connection string "forms" of web.config, whose
    ''' %NAME% parts are read from the environment (the start script sets the port).</summary>
    Public Class SqlData
        Implements IDisposable

        Public SQLComm As MySqlConnector.MySqlCommand
        Public SQLDReader As MySqlConnector.MySqlDataReader
        Private conn As MySqlConnector.MySqlConnection
        Private adapter As MySqlConnector.MySqlDataAdapter

        Public Sub New()
            Dim cs As String = System.Configuration.ConfigurationManager.ConnectionStrings("forms").ConnectionString
            conn = New MySqlConnector.MySqlConnection(Environment.ExpandEnvironmentVariables(cs))
        End Sub

        Public Sub CreateCommand(ByVal procedura As String)
            SQLComm = New MySqlConnector.MySqlCommand(procedura, conn)
            SQLComm.CommandType = CommandType.StoredProcedure
        End Sub

        Public Sub CreateDataAdapter(ByVal procedura As String)
            CreateCommand(procedura)
            adapter = New MySqlConnector.MySqlDataAdapter(SQLComm)
        End Sub

        ''' <summary>A ReturnValue parameter is read from the procedure's OUT parameter of that name.</summary>
        Public Sub AddParamToCommand(ByVal nazwa As String, ByVal wartosc As Object, ByVal typ As SqlDbType,
                                     Optional ByVal rozmiar As Integer = 0,
                                     Optional ByVal kierunek As ParameterDirection = ParameterDirection.Input)
            Dim wzor As New SqlClient.SqlParameter()
            wzor.SqlDbType = typ
            Dim p As New MySqlConnector.MySqlParameter(nazwa, wartosc)
            p.DbType = wzor.DbType
            If rozmiar > 0 Then p.Size = rozmiar
            p.Direction = If(kierunek = ParameterDirection.ReturnValue, ParameterDirection.Output, kierunek)
            SQLComm.Parameters.Add(p)
        End Sub

        Public Sub AddParamToAdapter(ByVal nazwa As String, ByVal wartosc As Object, ByVal typ As SqlDbType)
            AddParamToCommand(nazwa, wartosc, typ)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            If conn.State <> ConnectionState.Open Then conn.Open()
            Return SQLComm.ExecuteNonQuery()
        End Function

        ''' <summary>The reader stays open, in SQLDReader too, until Dispose.</summary>
        Public Function ExecuteDataReader() As MySqlConnector.MySqlDataReader
            If conn.State <> ConnectionState.Open Then conn.Open()
            SQLDReader = SQLComm.ExecuteReader()
            Return SQLDReader
        End Function

        Public Sub ExecuteDataReaderGlobal()
            ExecuteDataReader()
        End Sub

        ''' <summary>Fills a new DataSet into the caller's variable, a table for each SELECT.</summary>
        Public Sub FillDataSet(ByRef ds As DataSet)
            ds = New DataSet()
            adapter.Fill(ds)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If SQLDReader IsNot Nothing Then SQLDReader.Dispose()
            If adapter IsNot Nothing Then adapter.Dispose()
            If SQLComm IsNot Nothing Then SQLComm.Dispose()
            conn.Dispose()
        End Sub
    End Class

End Namespace
