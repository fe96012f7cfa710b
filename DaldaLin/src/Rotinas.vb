Imports System.Configuration
Imports System.Data.SqlClient

' class de rotinas do sistema: each call of ExecSql prepares Comando on a connection of its own.
Public Class Rotinas
    ''' <summary>
    ''' Replaced by every ExecSql call, so AddValue adds its parameters to whichever command is
    ''' current; they must therefore be added after ExecSql, and nothing in this class opens or runs
    ''' the command.
    ''' </summary>
    Public Comando As New SqlCommand("", New SqlConnection)

    Public Sub ExecSql(ByVal Banco As String, ByVal Sql As String, ByVal Tipo As String)
        ' Banco is a key in appSettings whose value is the connection string; the new connection
        ' is not opened here.
        Comando = New SqlCommand(Sql, New SqlConnection(ConfigurationManager.AppSettings(Banco)))
        ' Tipo is compared without regard to case; any other Tipo leaves CommandType.Text, so Sql
        ' runs as a plain statement.
        If LCase(Tipo) = "storedprocedure" Then Comando.CommandType = CommandType.StoredProcedure
    End Sub

    Public Sub ExecSql_login(ByVal Usuario As String, ByVal Senha As String, ByVal Sql As String, ByVal Tipo As String)
        ExecSql("banco", Sql, Tipo)
    End Sub

    Public Sub AddValue(ByVal Nome As String, ByVal Valor As Object, ByVal Tipo As SqlDbType)
        ' Tipo fixes the parameter's SQL type, so it is not inferred from Valor.
        Comando.Parameters.Add(Nome, Tipo).Value = Valor
    End Sub

    Public Sub ShowList(ByVal Sql As String, ByVal Banco As String, ByVal Lista As ListControl, ByVal Texto As String, ByVal Valor As String)
        Dim tabela As New DataTable
        Using conexao As New SqlConnection(ConfigurationManager.AppSettings(Banco))
            Dim adaptador As New SqlDataAdapter(Sql, conexao)
            ' Fill opens and closes the connection itself, and Using then disposes it, so the rows
            ' outlive the connection.
            adaptador.Fill(tabela)
        End Using
        Lista.SelectedValue = Nothing ' a value selected before (e.g. a placeholder) is not in the new rows
        ' Texto and Valor name the columns used for each item's text and value; DataBind rebuilds
        ' the items from the rows unless the control appends bound items.
        Lista.DataSource = tabela
        Lista.DataTextField = Texto
        Lista.DataValueField = Valor
        Lista.DataBind()
    End Sub

    Public Sub InserirList(ByVal Lista As ListControl, ByVal Texto As String, ByVal Valor As Object)
        ' Index 0 puts the item above the bound rows, so call this after ShowList, because a later
        ' DataBind rebuilds the list.
        Lista.Items.Insert(0, New ListItem(Texto, CStr(Valor)))
    End Sub

    Public Sub SelecionarList(ByVal Lista As ListControl, ByVal Valor As String, ByVal Modo As String)
        Call New webforms().SelectListValue(Lista, Valor, Modo)
    End Sub
End Class
