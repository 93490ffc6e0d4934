Option Compare Text

Imports System.Security.Cryptography
Imports System.Text

Public Class FormEngineer
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Cancel tells the caller that the engineer check was abandoned, not failed.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        InitializeComponent()
        ' The error label starts hidden and is shown only after a wrong entry.
        lblError.Text = "Incorrect Engineer Password Entered"
        lblError.Visible = False

    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOk.Click
        ' Trims the entry and compares it with today's generated code, ignoring case. A match
        ' closes the dialog with OK, and anything else falls through to the error path.
        If editPassword.Text.Trim.ToLower = GenerateDailyPassword().ToLower Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        lblError.Visible = True
        ' Clearing the box raises TextChanged, but with empty text that handler leaves the error
        ' label visible.
        editPassword.Text = ""
        editPassword.Focus()
    End Sub

    Private Sub editPassword_KeyPress(sender As Object, e As KeyPressEventArgs) Handles editPassword.KeyPress
        ' Enter runs the same check as the OK button, and setting Handled stops the key being
        ' processed any further.
        If e.KeyChar = vbCr Then
            e.Handled = True
            If editPassword.Text.Trim.ToLower = GenerateDailyPassword().ToLower Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            End If
            lblError.Visible = True
            editPassword.Text = ""
            editPassword.Focus()
        End If
    End Sub
    Private Sub editPassword_TextChanged(sender As Object, e As EventArgs) Handles editPassword.TextChanged
        ' The error label stays until the user types at least one character again.
        If editPassword.Text.Length > 0 Then
            lblError.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Uses the same derivation as GenerateDailyPassword but maps through a different alphabet, so
    ''' the same day gives a different code. This form does not call it.
    ''' </summary>
    Function GenerateDailyPasswordIODAddUsers() As String
        ' Pro013-  New routine to limit characters to A-Z,0-9
        Dim sAllowed As String = "Z0Y1X2W3V4U5T6A7B8C9DEFGHJKLMNPQRS"
        Dim sPassword As String = Format(DateTime.Now, "yyMMdd00ddMMyy")

        Dim encoding As New UnicodeEncoding()
        Dim BuffPassword() As Byte = encoding.GetBytes(sPassword.Trim().ToLower())

        Dim csp As New MD5CryptoServiceProvider()
        Dim hash() As Byte = csp.ComputeHash(BuffPassword)

        Dim iCharVal As Byte
        sPassword = ""
        For i As Integer = 0 To hash.Length - 1
            iCharVal = Math.Abs(hash(i))
            ' Change invalid characters
            While iCharVal > 34
                iCharVal = iCharVal - 34
            End While
            If Not (iCharVal > 0) Then iCharVal = 1
            sPassword = sPassword & Mid(sAllowed, iCharVal, 1)
        Next
        Return sPassword
    End Function

    Function GenerateDailyPassword() As String
        ' Pro013-  New routine to limit characters to A-Z,0-9
        Dim sAllowed As String = "ABCDEFGHJKLMNPQRSTUVWXYZ0123456789"
        ' The seed comes only from the local date, so the code stays the same all day and changes
        ' at midnight.
        Dim sPassword As String = Format(DateTime.Now, "yyMMdd00ddMMyy")

        Dim encoding As New UnicodeEncoding()
        Dim BuffPassword() As Byte = encoding.GetBytes(sPassword.Trim().ToLower())

        Dim csp As New MD5CryptoServiceProvider()
        ' MD5 yields 16 bytes, so the password is always 16 characters long.
        Dim hash() As Byte = csp.ComputeHash(BuffPassword)

        Dim iCharVal As Byte
        sPassword = ""
        For i As Integer = 0 To hash.Length - 1
            iCharVal = Math.Abs(hash(i))
            ' Change invalid characters
            While iCharVal > 34
                iCharVal = iCharVal - 34
            End While
            If Not (iCharVal > 0) Then iCharVal = 1
            sPassword = sPassword & Mid(sAllowed, iCharVal, 1)
        Next
        Return sPassword
    End Function

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub
End Class
