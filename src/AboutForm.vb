''' <summary>
''' Shows an about dialog whose label is filled with fixed credit text on load. The OK button closes
''' the form. Each link label tries to start an external process, and any exception is caught and
''' ignored, so a failed launch leaves the dialog open with no message.
''' </summary>
Public Class AboutForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub AboutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Blank lines between sections come from doubled vbNewLine breaks in the concatenation.
        lblVersion.Text = "Replay Manager" & vbNewLine _
                          & vbNewLine & "Version 1.51 (Supports replay versions 1.00-1.14)" _
                          & vbNewLine & "© 2003 ralveria & Garritro" & vbNewLine & vbNewLine _
                          & "This Program uses the zlib compression library" & vbNewLine _
                          & "written by Jean-loup Gailly and Mark Adler." _
                          & vbNewLine & vbNewLine _
                          & "Thanks to Robin Vale for documenting the w3g file format."


    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub llbtorsaVel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbtorsaVel.LinkClicked
        Try
            ' Starts a browser executable by name with the site address as its argument.
            System.Diagnostics.Process.Start("iexplore.exe", "www.replaytools.example")
        Catch
        End Try
    End Sub

    Private Sub llbxillie_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbxillie.LinkClicked
        Try
            ' Prefixing the label's own text with mailto: lets the shell open the default mail
            ' handler for that address.
            System.Diagnostics.Process.Start("mailto:" & llbxillie.Text)
        Catch
        End Try
    End Sub
End Class
