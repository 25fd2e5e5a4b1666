' The sign-in windows of both programs.
Public Class LoginTests
    ''' <summary>
    ''' Valider is enabled only while the server, mail and password boxes are all filled, and
    ''' clearing the server box disables it again.
    ''' </summary>
    <Fact>
    Public Sub AppLoginEnablesValiderOnlyWhenServerMailAndPasswordAreFilled()
        Using form As New Fever_RSS_Reader.Login()
            Assert.False(form.submit.Enabled)
            form.server.Text = "http://127.0.0.1:1"
            form.mail.Text = "reader@example.com"
            Assert.False(form.submit.Enabled)
            form.password.Text = "secret"
            Assert.True(form.submit.Enabled)
            form.server.Text = ""
            Assert.False(form.submit.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' This Login's button depends only on mail and password; the server box is not filled here.
    ''' </summary>
    <Fact>
    Public Sub WindowsApplicationLoginEnablesTheButtonOnlyWhenMailAndPasswordAreFilled()
        Using form As New WindowsApplication.Login()
            Assert.False(form.submit.Enabled)
            form.mail.Text = "reader@example.com"
            Assert.False(form.submit.Enabled)
            form.password.Text = "secret"
            Assert.True(form.submit.Enabled)
        End Using
    End Sub
End Class
