' Turns a command-line style argument list into update settings and shows a single live update
' window, forwarding that window's force-upgrade signal to subscribers of the shared
' OnForceUpgrade event. CheckUpdate checks the arguments and then either reuses the shared form or
' creates it and wires its handler. BringLiveUpdateToFront only surfaces a form that already
' exists.
Imports quameVik.CoreFoundation

Namespace Helper
Public Class AirDroidHelperInterface

    Private Shared updateForm As ProcForm = Nothing
    Public Shared Event OnForceUpgrade As EventHandler(Of EventArgs)

    Public Shared Sub CheckUpdate(ByVal myArg As List(Of String), ByVal blnIsFromCommandline As Boolean, ByVal blnCanForceUpgrade As Boolean, ByVal user As quameVik.Android.AirUser)
        ' Entries 1 through 5 are read without checks, so a list with fewer than six ends the
        ' call; entry 0 is never read.
        If myArg.Count < 6 Then
            Return
        End If

        Try
            Dim blnIsNotify As Boolean
            Dim strUpdateName As String
            Dim strUpdateInfo As String
            Dim blnIsSilently As Boolean
            Dim blnIsForce As Boolean
            Dim strSkinDir As String

            Dim strCommand = myArg(1)
            blnIsNotify = False
            If String.Compare(strCommand, "/notify", True) = 0 Then
                blnIsNotify = True
            End If
            strSkinDir = myArg(2)
            ' The skin path must name an existing file or directory; a missing path ends the call
            ' silently.
            If Not System.IO.File.Exists(strSkinDir) AndAlso Not System.IO.Directory.Exists(strSkinDir) Then
                Return
            End If

            strUpdateName = myArg(3)
            Dim strUpdateHeadInfo = myArg(4)
            strUpdateInfo = myArg(5)
            blnIsSilently = False
            If myArg.Count > 6 Then
                ' Only the exact string "1" sets a flag, so "true" or "01" leaves it False.
                blnIsSilently = myArg(6) = "1"
            End If

            blnIsForce = False
            If myArg.Count > 7 Then
                blnIsForce = myArg(7) = "1"
            End If

            ' While a live form exists, the new arguments are ignored and the existing window is
            ' surfaced instead.
            If updateForm IsNot Nothing AndAlso Not updateForm.IsDisposed Then
                updateForm.BringUpdateToFront()
                Return
            End If

            updateForm = New ProcForm(blnIsNotify, strSkinDir, strUpdateName, strUpdateHeadInfo, strUpdateInfo, blnIsSilently, blnIsForce, _
                                    blnIsFromCommandline, blnCanForceUpgrade, user)

            AddHandler updateForm.OnForceUpgrade, AddressOf ForceUpgrade
            updateForm.Show()
        Catch ex As Exception
            Common.LogException(ex.ToString(), "CheckUpdate")
        End Try
    End Sub

    Private Shared Sub ForceUpgrade(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent OnForceUpgrade(sender, e)
    End Sub

    Public Shared Sub BringLiveUpdateToFront()
        If updateForm Is Nothing OrElse updateForm.IsDisposed Then
            Return
        End If

        updateForm.BringUpdateToFront()
        ' Turning TopMost on and then off raises the window above others without leaving it pinned
        ' on top.
        updateForm.TopMost = True
        updateForm.TopMost = False
    End Sub

End Class
End Namespace
