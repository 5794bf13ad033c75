''' <summary>Members of RegisterForm (RegisterForm.vb) that the App uses.</summary>
Partial Public Class RegisterForm
    ''' <summary>The dialog was opened from the deactivation item (True) or the registration item (False).</summary>
    Public Global_deaktivation As Boolean

    ''' <summary>
    ''' Keeps the licence record in the settings the main window reads at start (the App's StringTable.GetString953,
    ''' GetString954 and GetString2368): its fields joined by "|" in the order MainForm's load splits them.
    ''' </summary>
    Public Sub writekey(ByVal evs As EvaluationStructure)
        Dim alanlar() As Object = {evs.UrunAdi, evs.user_PC, evs.DemoStartDate, evs.DemoLastCheckDate, evs.DemoCheckCount, evs.KeyStr,
                                   evs.UrunAdi, evs.user_GUID, evs.user_PC, evs.reg_date, evs.CheckCount, evs.LastCheck, evs.LicensePeriod}
        SaveSetting("AlnoRen PC", "Settings", "Licence", String.Join("|", alanlar))
    End Sub
End Class
