Namespace My

    Partial Friend Class MyApplication

        ' A new install gets its database settings from opscfg.txt, so they are read before
        ' Login loads.
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Common.GetConfigurationSettings()
        End Sub

    End Class

End Namespace
