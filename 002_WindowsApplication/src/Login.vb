Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography

Public Class Login

    ''' <summary>
    ''' Tries automatic sign-in from the saved file. On success Exit Sub skips showing this form.
    ''' Any exception, including a missing element, shows its message and falls through to the form.
    ''' </summary>
    Private Sub Login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim pubFileName As String = "ressources\reader-user.xml"
            If System.IO.File.Exists(pubFileName) Then
                'file already exists
                Dim xml As XmlDocument = New XmlDocument()
                xml.Load("ressources\reader-user.xml")
                Dim userLogin As String = xml.DocumentElement.SelectSingleNode("/user/email").InnerText
                Dim password As String = ReadStoredPassword(xml.DocumentElement.SelectSingleNode("/user/password").InnerText)
                xml = Nothing
                ' tests login
                Dim response As String = functions.DoLogin(userLogin, password)
                If response <> "KO" And response <> "403" Then
                    functions.AuthCode = response
                    Reader.Show()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Me.Show()

        mail.Focus()
    End Sub

    Private Sub submit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submit.Click
        If functions.EmailValide(mail.Text) = True Then
            submit.Text = "Connexion..."
            Dim token As String = functions.DoLogin(mail.Text, password.Text)
            ' Anything other than "KO" or "403" is treated as a token.
            Select Case token
                Case "KO"
                    submit.Text = "Valider"
                    MessageBox.Show("Erreur d'identification ou de communication avec le serveur.")
                    mail.Focus()
                Case "403"
                    submit.Text = "Valider"
                    MessageBox.Show("Erreur d'identification, veuillez vérifier les informations saisies.")
                    mail.Focus()
                Case Else
                    functions.AuthCode = token
                    Reader.Show()
            End Select
        Else
            MessageBox.Show("Adresse mail invalide.")
            mail.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same rule as password_TextChanged: the button is enabled only when both fields are
    ''' non-empty.
    ''' </summary>
    Private Sub mail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mail.TextChanged
        If mail.Text <> "" And password.Text <> "" Then
            submit.Enabled = True
        Else
            submit.Enabled = False
        End If
    End Sub

    Private Sub password_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles password.TextChanged
        If mail.Text <> "" And password.Text <> "" Then
            submit.Enabled = True
        Else
            submit.Enabled = False
        End If
    End Sub

    Private Sub mail_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mail.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13 ' return
                e.Handled = True ' tell Windows you've handled it
                password.Focus()
        End Select
    End Sub

    Private Sub password_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles password.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                e.Handled = True
                ' Enter submits even when the button was disabled. An empty address still fails
                ' EmailValide.
                submit.Enabled = True
                submit_Click(password, EventArgs.Empty)
        End Select
    End Sub

    Private Sub mail_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles mail.Enter
        mail.SelectAll()
    End Sub

    Private Sub password_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles password.Enter
        password.SelectAll()
    End Sub

    ''' <summary>
    ''' Accepts a protected Base64 value. Text that is not Base64, or cannot be unprotected for this
    ''' user, is returned unchanged.
    ''' </summary>
    Private Shared Function ReadStoredPassword(ByVal stored As String) As String
        Try
            Dim data As Byte() = ProtectedData.Unprotect(Convert.FromBase64String(stored), Nothing, DataProtectionScope.CurrentUser)
            Return Encoding.UTF8.GetString(data)
        Catch ex As FormatException
            Return stored
        Catch ex As CryptographicException
            Return stored
        End Try
    End Function
End Class
