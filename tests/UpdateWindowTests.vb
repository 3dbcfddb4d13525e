' The update window, opened in the test process through CheckUpdate as its callers open it.
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class UpdateWindowTests

    Private skin As String

    ' Writes a small image for the window's skin into folder.
    Public Shared Function MakeSkin(folder As String) As String
        Dim skin = Path.Combine(folder, "skin.png")
        Using image As New Drawing.Bitmap(8, 8)
            image.Save(skin, Drawing.Imaging.ImageFormat.Png)
        End Using
        Return skin
    End Function

    <SetUp>
    Public Sub WriteSkin()
        skin = MakeSkin(Path.GetTempPath())
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        For Each openWindow In Application.OpenForms.Cast(Of Form)().ToList()
            openWindow.Close()
        Next
    End Sub

    Private Sub Check(ParamArray args As String())
        Helper.AirDroidHelperInterface.CheckUpdate(args.ToList(), False, True, Nothing)
    End Sub

    Private Function Window() As Form
        Return Application.OpenForms.Cast(Of Form)().Single()
    End Function

    Private Function ButtonNamed(text As String) As Button
        Return Window().Controls.OfType(Of Button)().SingleOrDefault(Function(b) b.Text = text)
    End Function

    <Test>
    Public Sub OpensOneWindowWithTheGivenTexts()
        Check("850", "/notify", skin, "Version 2", "Ready to install", "Fixes")
        Check("850", "/notify", skin, "Version 3", "Other", "Other")
        Assert.That(Window().Text, [Is].EqualTo("Version 2"))
        Assert.That(Window().Controls.OfType(Of Label)().Single().Text, [Is].EqualTo("Ready to install"))
        Assert.That(Window().Controls.OfType(Of TextBox)().Single().Text, [Is].EqualTo("Fixes"))
        Assert.That(ButtonNamed("Later"), [Is].Not.Null)
    End Sub

    <Test>
    Public Sub OpensNoWindowForTooFewEntriesOrNoSkinButOneForASkinDirectory()
        Check("850", "/notify", skin, "Version 2", "Ready")
        Check("850", "/notify", skin & ".missing", "Version 2", "Ready", "Fixes")
        Assert.That(Application.OpenForms.Count, [Is].EqualTo(0))
        Check("850", "/notify", Path.GetTempPath(), "Version 2", "Ready", "Fixes")
        Assert.That(Window().Text, [Is].EqualTo("Version 2"))
    End Sub

    <Test>
    Public Sub UpdateRaisesTheSharedForceUpgrade()
        Dim raised = 0
        Dim handler As EventHandler(Of EventArgs) = Sub(sender, e) raised += 1
        AddHandler Helper.AirDroidHelperInterface.OnForceUpgrade, handler
        Try
            Check("868", "/show", skin, "Version 2", "Ready", "Fixes")
            ButtonNamed("Update").PerformClick()
        Finally
            RemoveHandler Helper.AirDroidHelperInterface.OnForceUpgrade, handler
        End Try
        Assert.That(raised, [Is].EqualTo(1))
        Assert.That(Application.OpenForms.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ForcedUpdateHasNoLaterButton()
        Check("868", "/show", skin, "Version 2", "Ready", "Fixes", "0", "1")
        Assert.That(ButtonNamed("Later"), [Is].Null)
        Assert.That(Window().ControlBox, [Is].False)
    End Sub

    <Test>
    Public Sub BringToFrontWithNoWindowDoesNothing()
        Helper.AirDroidHelperInterface.BringLiveUpdateToFront()
        Check("850", "/notify", skin, "Version 2", "Ready", "Fixes")
        ButtonNamed("Later").PerformClick()
        Helper.AirDroidHelperInterface.BringLiveUpdateToFront()
        Assert.That(Application.OpenForms.Count, [Is].EqualTo(0))
    End Sub

End Class
