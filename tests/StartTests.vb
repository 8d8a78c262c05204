Imports System.Windows.Forms
Imports Xunit

Public Class StartTests

    Private Shared Sub StartAndExit()
        ' Declared first so the lambda can refer to itself and unsubscribe.
        Dim exitOnce As EventHandler = Nothing
        exitOnce = Sub(sender, e)
                       RemoveHandler Application.Idle, exitOnce
                       Application.Exit()
                   End Sub
        AddHandler Application.Idle, exitOnce
        ' Main blocks in the message loop until the first Idle event calls Application.Exit.
        My.MyApplication.Main(New String() {})
    End Sub

    <Fact>
    Public Sub SavesSettingsAtShutdownOnlyWhenAsked()
        Dim saves As Integer = 0
        ' The count carries over both runs, so the second assertion checks that no save was added.
        AddHandler My.Settings.SettingsSaving, Sub(sender, e) saves += 1

        StartAndExit()
        Assert.Equal(1, saves)

        My.Application.SaveMySettingsOnExit = False
        StartAndExit()
        Assert.Equal(1, saves)
    End Sub

End Class
