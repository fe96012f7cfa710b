Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Web

' class de permissoes aos usuarios, liberaçao de botões: the flags of the signed-in profile for the current
' screen (the page's file name), from sgacesso. Positions: 1 Incluir, 2 Alterar, 3 Excluir, 4 Salvar,
' 5 Cancelar, 6 unused, 7 Pesquisar. Only "F" disables; with no row the string is empty and enables all.
Public Class menu
    Private botoes As String
    Private tela As String

    Public Function GetBotoesCadastro() As String
        Return GetBotoes()
    End Function

    Public Function GetBotoesMostrar() As String
        Return GetBotoes()
    End Function

    Public Function GetBotoesSalvar() As String
        Return GetBotoes()
    End Function

    Public Function GetTela() As String
        GetBotoes()
        Return tela
    End Function

    Private Function GetBotoes() As String
        If botoes Is Nothing Then
            botoes = ""
            tela = ""
            Dim contexto As HttpContext = HttpContext.Current
            Using conexao As New SqlConnection(ConfigurationManager.AppSettings("banco"))
                Dim comando As New SqlCommand("select a.Inclusao, a.Alteracao, a.Exclusao, a.Consulta, a.Tela from sgacesso a, sgperfil p where a.PerCodigo = p.PerCodigo and p.PerDescricao = @PerDescricao and a.FunCodigo = @FunCodigo", conexao)
                comando.Parameters.Add("@PerDescricao", SqlDbType.VarChar).Value = New Utilitario().PegarParametro(contexto.User.Identity.Name, 3)
                comando.Parameters.Add("@FunCodigo", SqlDbType.VarChar).Value = LCase(IO.Path.GetFileNameWithoutExtension(contexto.Request.Path))
                conexao.Open()
                Dim dr As SqlDataReader = comando.ExecuteReader()
                If dr.Read Then
                    Dim inclusao As String = dr("Inclusao"), alteracao As String = dr("Alteracao")
                    Dim salvar As String = IIf(inclusao = "T" Or alteracao = "T", "T", "F")
                    botoes = inclusao & alteracao & dr("Exclusao") & salvar & salvar & "T" & dr("Consulta")
                    tela = dr("Tela")
                End If
            End Using
        End If
        Return botoes
    End Function
End Class
