' WinForms under Mono breaks when test collections run in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormTests

    <Fact>
    Public Sub StartShowsTheDatenaustauschWindow()
        ' The VB application framework type, reached by reflection because it is not public.
        Dim myProject = GetType(frmDatenaustausch).Assembly.GetType("Datenaustausch.My.MyProject")
        Dim app = myProject.GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim appType = GetType(ApplicationServices.WindowsFormsApplicationBase)
        ' Builds the startup form without running the message loop.
        appType.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Using mainForm = CType(appType.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app), Form)
            Assert.IsType(Of frmDatenaustausch)(mainForm)
        End Using
    End Sub

    <Fact>
    Public Sub AbbrechenClosesTheWindow()
        Using form As New frmDatenaustausch
            form.Show()
            CType(form.Controls("butAbbrechen"), Button).PerformClick()
            ' Closing a shown, non-modal form also disposes it.
            Assert.True(form.IsDisposed)
        End Using
    End Sub
End Class
