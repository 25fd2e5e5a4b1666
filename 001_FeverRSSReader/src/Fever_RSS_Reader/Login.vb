Imports System.Xml

Namespace Fever_RSS_Reader
''' <summary>
''' Login form that tries an automatic sign-in from a saved XML profile on load and otherwise lets
''' the user enter server, email and password; any string from functions.DoLogin other than "KO" or
''' "403" is kept as functions.APIKey before Reader is shown.
''' </summary>
Public Class Login

    Private Sub Login_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            'si le fichier de config est présent, lance la connexion automatique 
            If System.IO.File.Exists(IO.Path.Combine("ressources", "reader-user.xml")) Then

                Dim user As XmlDocument = New System.Xml.XmlDocument()
                user.Load("ressources\reader-user.xml")
                ' The XPath queries are absolute, so the file needs a user root with server, email
                ' and password children; a missing node makes InnerText throw, which the Catch
                ' turns into a message box and the manual form.
                Dim mailServer As String = user.DocumentElement.SelectSingleNode("/user/server").InnerText
                Dim mailUser As String = user.DocumentElement.SelectSingleNode("/user/email").InnerText
                Dim mailPassword As String = user.DocumentElement.SelectSingleNode("/user/password").InnerText

                server.Text = mailServer
                mail.Text = mailUser
                password.Text = mailPassword

                user = Nothing

                Dim APIKey As String = functions.DoLogin(mailServer, mailUser, mailPassword)
                ' Only these two strings count as failures; every other returned value is stored
                ' as the key and opens Reader without ever showing this form.
                If APIKey <> "KO" And APIKey <> "403" Then
                    functions.APIKey = APIKey
                    Reader.Show()
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Reached when the profile is absent, the automatic sign-in failed or an exception
        ' occurred; the fields keep whatever the profile loaded so the user can correct them.
        Me.Show()
        server.Focus()

    End Sub

    Private Sub submit_Click(sender As System.Object, e As System.EventArgs) Handles submit.Click

        ' The address is checked before any network call, so invalid input never reaches DoLogin.
        If functions.EmailValide(mail.Text) Then

            ' The caption is reset only on the two failure paths; on success it keeps showing
            ' "Connexion...".
            submit.Text = "Connexion..."

            Dim APIKey As String = functions.DoLogin(server.Text, mail.Text, password.Text)

            Select Case APIKey

                Case "KO"
                    submit.Text = "Valider"
                    MessageBox.Show("Erreur d'identification ou de communication avec le serveur.")
                    mail.Focus()

                Case "403"
                    submit.Text = "Valider"
                    MessageBox.Show("Erreur d'identification, veuillez vérifier les informations saisies.")
                    mail.Focus()

                Case Else
                    functions.APIKey = APIKey
                    Reader.Show()

            End Select


        Else
            MessageBox.Show("Adresse mail invalide.")
            mail.Focus()

        End If

    End Sub

    Private Sub server_TextChanged(sender As System.Object, e As System.EventArgs) Handles server.TextChanged
        ' Submit stays disabled until all three fields are non-empty; the same test is repeated in
        ' each of the three TextChanged handlers, so a rule change must be made in all of them.
        If server.Text <> "" And mail.Text <> "" And password.Text <> "" Then
            submit.Enabled = True
        Else
            submit.Enabled = False
        End If
    End Sub

    Private Sub mail_TextChanged(sender As System.Object, e As System.EventArgs) Handles mail.TextChanged
        If server.Text <> "" And mail.Text <> "" And password.Text <> "" Then
            submit.Enabled = True
        Else
            submit.Enabled = False
        End If
    End Sub

    Private Sub password_TextChanged(sender As System.Object, e As System.EventArgs) Handles password.TextChanged
        If server.Text <> "" And mail.Text <> "" And password.Text <> "" Then
            submit.Enabled = True
        Else
            submit.Enabled = False
        End If
    End Sub

    Private Sub mail_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mail.KeyPress
        ' Enter in the email box moves to the password box instead of submitting; Handled stops
        ' the default key processing.
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            password.Focus()
        End If
    End Sub

    Private Sub password_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles password.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            submit.Enabled = True
            ' Calling the handler directly bypasses the button's Enabled state, so Enter runs the
            ' same validation as a click even if another field is empty.
            submit_Click(password, EventArgs.Empty)
        End If
    End Sub

    Private Sub mail_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mail.Enter
        ' Selecting everything on focus lets typing replace the previous value, such as one loaded
        ' from the profile.
        mail.SelectAll()
    End Sub

    Private Sub password_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles password.Enter
        password.SelectAll()
    End Sub

End Class
End Namespace
