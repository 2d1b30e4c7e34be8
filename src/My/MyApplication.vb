' When a second copy of the application starts, the running instance shows a five-second tray
' balloon built from two stored strings.
Imports App.Holders

Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Global.NetMeterRevV5.NetMeterRevolutionMain.NMTray.ShowBalloonTip(5000, EmbeddedResources.ReadEncodedString(1), EmbeddedResources.ReadEncodedString(40), ToolTipIcon.Info)
        End Sub

    End Class
End Namespace
