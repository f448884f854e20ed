Module Program

    ' The start: opens the connection test form with the licensing servers named in App.config.
    Sub Main()
        Dim testForm As New HMRCPostTest
        testForm.LicServer = ConfigurationManager.AppSettings("LicServer")
        testForm.AltLicServer = ConfigurationManager.AppSettings("AltLicServer")
        Application.Run(testForm)
    End Sub

End Module
