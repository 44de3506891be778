Imports System.Reflection
Imports TalleLor

Public Class FormTests

    <Fact>
    Public Sub SavedSettingsComeBackInANewWindow()
        ' The settings object is shared, so its six values are saved first and written back in
        ' Finally, leaving stored settings as they were.
        Dim settings As TalleLor.My.MySettings = TalleLor.My.MySettings.Default
        Dim saved As String() = {settings.SrcServer, settings.SrcDatabase, settings.ImageFolder, settings.DestServer, settings.DestDatabase, settings.LogFolder}

        Try
            Using first As New frmMain
                first.Show()
                first.txtSrcServer.Text = "/data/legacy"
                first.txtSrcDatabase.Text = "Recorder"
                first.txtSrcImages.Text = "/data/images"
                first.txtDestServer.Text = "/data/new"
                first.txtDestDatabase.Text = "Records"
                first.txtLog.Text = "/data/log"
                ' Calls the protected OnLinkClicked through reflection to raise LinkClicked as a
                ' click would, which saves the six boxes.
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(first.linkSaveSettings, {New LinkLabelLinkClickedEventArgs(first.linkSaveSettings.Links(0))})
            End Using

            ' Reload rereads the stored values, so the second window shows what was saved rather
            ' than the in-memory values.
            settings.Reload()

            Using second As New frmMain
                second.Show()
                Assert.Equal({"/data/legacy", "Recorder", "/data/images", "/data/new", "Records", "/data/log"},
                             {second.txtSrcServer.Text, second.txtSrcDatabase.Text, second.txtSrcImages.Text, second.txtDestServer.Text, second.txtDestDatabase.Text, second.txtLog.Text})
                Assert.StartsWith("Version ", second.lblVersion.Text)
            End Using
        Finally
            settings.SrcServer = saved(0)
            settings.SrcDatabase = saved(1)
            settings.ImageFolder = saved(2)
            settings.DestServer = saved(3)
            settings.DestDatabase = saved(4)
            settings.LogFolder = saved(5)
            settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub EachRunAppendsItsBeginAndEndToTheLog()
        Using run As New ConversionRun
            ' Runs with no step checked still write a begin and an end entry, and each run appends
            ' to the log rather than replacing it, giving four entries.
            run.Convert()
            run.Convert()

            Dim entries As String() = run.Log.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(4, entries.Length)
            Assert.StartsWith("Begin conversion [", entries(0))
            Assert.StartsWith("End conversion [", entries(1))
            Assert.StartsWith("Begin conversion [", entries(2))
            Assert.True(run.Form.btnConvert.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AFailedRunStillClosesTheLogAndGivesTheFormBack()
        Using run As New ConversionRun
            ' A source database name that does not exist makes the run throw. The log still starts
            ' with its begin entry, and the button and cursor are restored.
            run.Form.txtSrcDatabase.Text = "missing"

            Assert.ThrowsAny(Of Exception)(Sub() run.Convert())

            Assert.StartsWith("Begin conversion [", run.Log)
            Assert.True(run.Form.btnConvert.Enabled)
            Assert.Equal(Cursors.Default, run.Form.Cursor)
        End Using
    End Sub

End Class
