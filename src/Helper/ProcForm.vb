Namespace Helper
Public Class ProcForm
    Inherits Form

    Public Event OnForceUpgrade As EventHandler(Of EventArgs)

    Private ReadOnly blnCanForceUpgrade As Boolean
    Private ReadOnly blnIsSilently As Boolean

    Public Sub New(ByVal blnIsNotify As Boolean, ByVal strSkinDir As String, ByVal strUpdateName As String, ByVal strUpdateHeadInfo As String, ByVal strUpdateInfo As String, ByVal blnIsSilently As Boolean, ByVal blnIsForce As Boolean, _
                   ByVal blnIsFromCommandline As Boolean, ByVal blnCanForceUpgrade As Boolean, ByVal user As quameVik.Android.AirUser)
        Me.blnCanForceUpgrade = blnCanForceUpgrade
        Me.blnIsSilently = blnIsSilently

        Text = strUpdateName
        ClientSize = New Size(400, 300)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        ' A forced update can't be put off: no close box and no Later button.
        ControlBox = Not blnIsForce

        Controls.Add(New PictureBox With {.Image = If(System.IO.File.Exists(strSkinDir), Image.FromFile(strSkinDir), Nothing), .SizeMode = PictureBoxSizeMode.Zoom, .Bounds = New Rectangle(10, 10, 64, 64)})
        Controls.Add(New Label With {.Text = strUpdateHeadInfo, .Bounds = New Rectangle(84, 10, 306, 64)})
        Controls.Add(New TextBox With {.Text = strUpdateInfo, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Bounds = New Rectangle(10, 84, 380, 166)})

        Dim btnUpdate As New Button With {.Text = "Update", .Bounds = New Rectangle(210, 260, 85, 28)}
        AddHandler btnUpdate.Click, AddressOf UpdateClicked
        Controls.Add(btnUpdate)
        AcceptButton = btnUpdate
        If Not blnIsForce Then
            Dim btnLater As New Button With {.Text = "Later", .Bounds = New Rectangle(305, 260, 85, 28)}
            AddHandler btnLater.Click, AddressOf LaterClicked
            Controls.Add(btnLater)
        End If

        ' A notification opens at the bottom-right corner of the working area.
        If blnIsNotify Then
            StartPosition = FormStartPosition.Manual
            Dim area = Screen.PrimaryScreen.WorkingArea
            Location = New Point(area.Right - Width, area.Bottom - Height)
        Else
            StartPosition = FormStartPosition.CenterScreen
        End If
    End Sub

    Public Sub BringUpdateToFront()
        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Normal
        End If
        Show()
        Activate()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Silently: nobody is asked, the window goes on as if Update had been pressed.
        If blnIsSilently Then
            UpdateClicked(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub UpdateClicked(ByVal sender As Object, ByVal e As EventArgs)
        If blnCanForceUpgrade Then
            RaiseEvent OnForceUpgrade(Me, EventArgs.Empty)
        End If
        Close()
    End Sub

    Private Sub LaterClicked(ByVal sender As Object, ByVal e As EventArgs)
        Close()
    End Sub

End Class
End Namespace
