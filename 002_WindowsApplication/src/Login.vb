' Runs sign-in for the reader window. On load it tries a silent login with credentials read from
' an encrypted user file; otherwise it shows the form, where the text boxes gate the submit button
' and Enter moves focus or submits. A response other than the failure markers "KO" and "403" is
' stored in functions.APIKey before Reader is shown.
Imports System.Xml

Public Class Login

    ''' <summary>
    ''' Tries automatic sign-in from the saved encrypted user file. On success Exit Sub skips showing this form.
    ''' Any exception, including a missing element, shows its message and falls through to the form.
    ''' </summary>
    Private Sub Login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The path is built from the AppData environment variable, the product name and the
            ' file name held by Reader, so each Windows user has a separate file.
            Dim pubFileName As String = IO.Path.Combine(Environ("AppData"), Application.ProductName, Reader.user_info_file)
            If System.IO.File.Exists(pubFileName) Then
                'file already exists
                Dim xml As XmlDocument = New XmlDocument()
                xml.LoadXml(functions.Decrypt(System.IO.File.ReadAllText(pubFileName)))
                ' These XPath expressions are absolute, so the decrypted root element must be
                ' named user.
                Dim userServer As String = xml.DocumentElement.SelectSingleNode("/user/server").InnerText
                Dim userLogin As String = xml.DocumentElement.SelectSingleNode("/user/email").InnerText
                Dim password As String = xml.DocumentElement.SelectSingleNode("/user/password").InnerText
                xml = Nothing
                ' tests login
                Dim response As String = functions.DoLogin(userServer, userLogin, password)
                ' Only these two strings count as failure, so any other reply, even an empty one,
                ' is kept as the API key.
                If response <> "KO" And response <> "403" Then
                    functions.APIKey = response
                    Reader.Show()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Reached after a failed silent login, when no saved file exists, or after an exception.
        Me.Show()

        mail.Focus()
    End Sub

    Private Sub submit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submit.Click
        ' An address that fails the format check never reaches the network call.
        If functions.EmailValide(mail.Text) = True Then
            submit.Text = "Connexion..."
            Dim token As String = functions.DoLogin(server.Text, mail.Text, password.Text)
            ' "KO" (no Auth field or no reply) and "403" (rejected credentials) get different
            ' messages; only these two paths restore the button caption.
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
                    functions.APIKey = token
                    ' The login form itself is not closed here.
                    Reader.Show()
            End Select
        Else
            MessageBox.Show("Adresse mail invalide.")
            mail.Focus()
        End If
    End Sub

    Private Sub mail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mail.TextChanged
        ' The password handler keeps the same rule, so the button is enabled only while both boxes
        ' hold text.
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
        Select Case e.KeyChar
            Case ControlChars.Cr ' return
                e.Handled = True ' tell Windows you've handled it
                ' Enter in the mail box moves focus to the password box instead of submitting.
                password.Focus()
        End Select
    End Sub

    Private Sub password_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles password.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Cr
                e.Handled = True
                submit.Enabled = True
                ' The click handler is called directly, so Enter submits even when a box is empty;
                ' an empty or badly formed address is then rejected by the e-mail check.
                submit_Click(password, EventArgs.Empty)
        End Select
    End Sub

    Private Sub mail_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles mail.Enter
        ' Selecting the whole text on focus lets new typing replace the old value.
        mail.SelectAll()
    End Sub

    Private Sub password_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles password.Enter
        password.SelectAll()
    End Sub
End Class
