' Shows a fixed-size about box with the running assembly's version, opens the home link when
' clicked, and closes on a click on the form, picture or product labels.
Imports System.Windows.Forms

Public Class About

    Private Sub About_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Setting the minimum and maximum to the current size stops the user from resizing the
        ' form.
        Me.MaximumSize = New Size(Me.Width, Me.Height)
        Me.MinimumSize = Me.MaximumSize
        lbProduct.Text = "USB LED panel " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        ' The link covers the whole label text, so a click anywhere on it passes this target to
        ' lblHome_LinkClicked as LinkData.
        lblHome.Links.Add(0, lblHome.Text.Length, "http://www.plugin-author.example/uccnc_led_plugin/index.html")
    End Sub

    Private Sub About_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick, PictureBox1.MouseClick, lbProduct.MouseClick,
        Label1.MouseClick
        Me.Close()
    End Sub

    Private Sub lblHome_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblHome.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString)
    End Sub
End Class
