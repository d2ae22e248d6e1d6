Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub LoadPreparesTheLaptop()
        Dim app As New App()
        Assert.Equal("", app.Read(app.Main, Function() app.Main.ToolStripStatusLabel1.Text))
        Assert.True(IO.File.Exists(IO.Path.Combine(app.Folder, "C:\ProgramData\Connect\iDET.xml")))
        Assert.Contains("cmd /c netsh wlan delete profile DOE-BYO", app.Log())
        app.Click(app.Main.Button2)
        App.WaitFor(Function() app.Closed)
    End Sub
End Class
