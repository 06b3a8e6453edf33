''' <summary>
''' Tests drive the program's main form through the Banc helpers, with real reads and writes on the
''' meteo_test database and the temporary settings and log files. The program keeps its state in
''' shared globals (settings such as I_host, the log path, Reader, db_D, DataRecord_Jour), so each
''' test begins by opening a new window with Fenetre and then filling the settings with Regle.
''' Chargement adds readings to the data table, starts the program, and compares the minimaxibis
''' rows it builds with extremes worked out from its own tables.
''' </summary>
Public Class Demarrage
    <Fact>
    Sub Les_reglages_ecrits_par_Ecrit_db_sont_relus_au_demarrage()
        Dim f = Fenetre()
        Regle(f)
        f.Frequence.Value = 15
        f.FrançaisToolStripMenuItem.PerformClick() ' set_lang enregistre les réglages
        ' Clearing the globals leaves the reopened window only one source for these values: the
        ' settings file written by the language click.
        I_host = Nothing : I_port = Nothing : D_db = Nothing : I_user = Nothing : I_pw = Nothing : I_drv = Nothing
        f = Fenetre()
        Assert.Equal({"127.0.0.1", "3306", "meteo_test", "minimaxi", "minimaxi"}, {f.Host.Text, f.Port.Text, f.database.Text, f.user.Text, f.PW.Text})
        Assert.Equal(Pilote, f.driver.SelectedItem)
        Assert.Equal(15D, f.Frequence.Value)
    End Sub
End Class

Public Class Langue
    <Fact>
    Sub Le_menu_Langue_traduit_menus_libelles_et_messages_sans_toucher_aux_reglages()
        Dim f = Fenetre()
        Regle(f)
        Assert.Equal("Aucun serveur sélectionné", f.trad_13)
        f.AnglaisToolStripMenuItem.PerformClick()
        Assert.Equal({"Quit", "Start", "Server", "No server selected"}, {f.QuitteToolStripMenuItem.Text, f.DémarrerToolStripMenuItem.Text, f.Label38.Text, f.trad_13})
        f.EspagnolToolStripMenuItem.PerformClick()
        Assert.Equal({"Salir", "Iniciar", "Servidor", "Ningún servidor seleccionado"}, {f.QuitteToolStripMenuItem.Text, f.DémarrerToolStripMenuItem.Text, f.Label38.Text, f.trad_13})
        f.FrançaisToolStripMenuItem.PerformClick()
        Assert.Equal({"Quitte", "Démarrer", "Serveur", "Aucun serveur sélectionné"}, {f.QuitteToolStripMenuItem.Text, f.DémarrerToolStripMenuItem.Text, f.Label38.Text, f.trad_13})
        Assert.Equal({"127.0.0.1", "3306", "meteo_test", "minimaxi", "minimaxi"}, {f.Host.Text, f.Port.Text, f.database.Text, f.user.Text, f.PW.Text})
    End Sub
End Class

Public Class Logs
    <Fact>
    Sub Efface_supprime_le_log()
        Dim f = Fenetre()
        Log("essai")
        Assert.True(File.Exists(NOAA_MIN_MAX_LOG))
        f.EffaceToolStripMenuItem.PerformClick()
        Assert.False(File.Exists(NOAA_MIN_MAX_LOG))
        ' The substitute DeleteFile throws FileNotFoundException for a missing file, so this
        ' second click passes only if the menu handler absorbs that exception.
        f.EffaceToolStripMenuItem.PerformClick() ' le log n'existe plus : rien ne doit s'échapper
    End Sub
End Class

Public Class Chargement
    ' Trois relevés par jour, à ces heures locales ; chaque extrême d'une sonde tombe sur un autre relevé.
    Private Shared ReadOnly Heures As String() = {"0800", "1430", "2000"}
    ''' <summary>
    ''' One row per reading, in the order of Heures, and one column per probe 1 to 4; for probe 1
    ''' the values 5.0, 12.3 and 7.0 put the minimum at reading 0 and the maximum at reading 1, as
    ''' Extremes states.
    ''' </summary>
    Private Shared ReadOnly T As Object()() = {New Object() {5.0, 6.0, 7.0, 8.0}, New Object() {12.3, 4.0, 9.5, 8.5}, New Object() {7.0, 7.5, 6.5, 10.1}}
    ''' <summary>
    ''' For probe 2 the humidities 40, 45 and 35 give the maximum at reading 1 and the minimum at
    ''' reading 2.
    ''' </summary>
    Private Shared ReadOnly H As Object()() = {New Object() {30, 40, 50, 60}, New Object() {25, 45, 55, 65}, New Object() {35, 35, 60, 58}}
    ' Colonne de minimaxibis et relevé où tombe l'extrême.
    Private Shared ReadOnly Extremes As (String, Integer)() = {
        ("t_1_mini", 0), ("t_1_maxi", 1), ("t_2_mini", 1), ("t_2_maxi", 2), ("t_3_mini", 2), ("t_3_maxi", 1), ("t_4_mini", 0), ("t_4_maxi", 2),
        ("h_1_mini", 1), ("h_1_maxi", 2), ("h_2_mini", 2), ("h_2_maxi", 1), ("h_3_mini", 0), ("h_3_maxi", 2), ("h_4_mini", 2), ("h_4_maxi", 1)}

    ''' <summary>
    ''' Needs at least three timestamps, and they pair with Heures by index; the same array is
    ''' returned so that Verifie can compare the TStamp columns with it.
    ''' </summary>
    Private Shared Function Jour(amj As String, ParamArray tstamps() As Long) As Long()
        For i = 0 To 2
            Releve(tstamps(i), amj, Heures(i), T(i), H(i))
        Next
        Return tstamps
    End Function

    ''' <summary>
    ''' Column "t_3_maxi" gives probe index 2 from its third character, and its value is T(1)(2) =
    ''' 9.5, compared to one decimal place; recdateTZ must equal amj followed by the hour, for
    ''' example 20240715 and 1430 giving 202407151430.
    ''' </summary>
    Private Shared Sub Verifie(amj As String, tstamps() As Long, recdateUTC As Long, Optional sauf As String = "")
        Dim l = Ligne(amj)
        Assert.Equal(recdateUTC, CLng(l("recdateUTC")))
        For Each e In Extremes.Where(Function(x) x.Item1 <> sauf)
            Dim sonde = CInt(e.Item1.Substring(2, 1)) - 1
            Dim valeur = If(e.Item1(0) = "t"c, T, H)(e.Item2)(sonde)
            Assert.Equal(CDbl(valeur), CDbl(l(e.Item1)), 1)
            Assert.Equal(tstamps(e.Item2), CLng(l("TStamp_" & e.Item1)))
            Assert.Equal(CLng(amj & Heures(e.Item2)), CLng(l("recdateTZ_" & e.Item1)))
        Next
    End Sub

    Private Shared Function Demarre() As formexe
        Dim f = Fenetre()
        Regle(f)
        f.DémarrerToolStripMenuItem.PerformClick()
        Return f
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test begins with no minimaxibis table
    ''' (Demarrer must create it) and with only the readings it adds itself.
    ''' </summary>
    Public Sub New()
        Sql("DROP TABLE IF EXISTS minimaxibis")
        Sql("DELETE FROM data")
    End Sub

    <Fact>
    Sub Demarrer_puis_la_minuterie_rebatissent_les_minimaxi_du_jour()
        ' The expected recdateUTC is local midnight in UTC: one hour earlier in January and two
        ' hours earlier in July.
        Dim hiver = Jour("20240115", 1705302000, 1705325400, 1705345200)
        Dim ete = Jour("20240715", 1721023200, 1721046600, 1721066400)
        Dim f = Demarre() ' Table_exists crée minimaxibis, puis Litdb
        Assert.Equal(2L, CLng(Sql("SELECT COUNT(*) FROM minimaxibis")))
        Verifie("20240115", hiver, 202401142300)
        Verifie("20240715", ete, 202407142200)
        ' Both fields come from the latest reading, at 20:00 on 15 July: once as the local stamp
        ' and once as a dd/MM/yyyy date.
        Assert.Equal({"202407152000", "15/07/2024"}, {f.Last_TS.Text, f.Lastrec_noaa.Text})
        Assert.Equal("2024", date_annee) ' TestData
        Assert.Equal({"202401150000", "202407150000"}, DataRecord_Jour.Select(Function(d) d.recdateTZ))

        ' Un relevé de 22:00 arrive : nouveau maximum de la sonde 1, le reste dans les bornes du jour.
        Releve(1721073600, "20240715", "2200", {20.0, 6.0, 7.0, 9.0}, {30, 40, 56, 60})
        ' Calling the protected OnTick through reflection raises Tick at once and on this thread,
        ' without waiting for the timer's interval.
        GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.Timer1, {EventArgs.Empty})
        Assert.Equal(2L, CLng(Sql("SELECT COUNT(*) FROM minimaxibis")))
        Verifie("20240115", hiver, 202401142300)
        ' Only probe 1 goes beyond its range, since 20.0 is above 12.3; probe 4's 9.0 stays
        ' between 8.0 and 10.1, and humidity 56 stays between 50 and 60.
        Verifie("20240715", ete, 202407142200, sauf:="t_1_maxi")
        Dim l = Ligne("20240715")
        Assert.Equal({20.0, 1721073600, 202407152200}, {CDbl(l("t_1_maxi")), CDbl(l("TStamp_t_1_maxi")), CDbl(l("recdateTZ_t_1_maxi"))})
        Assert.Equal("202407152200", f.Last_TS.Text)
    End Sub

    <Fact>
    Sub Un_jour_avec_une_sonde_vide_est_journalise_et_non_insere()
        Jour("20240115", 1705302000, 1705325400, 1705345200)
        ' A NULL temperature for probe 3 makes this day's data incomplete.
        Releve(1705388400, "20240116", "0800", {5.0, 6.0, DBNull.Value, 8.0}, {30, 40, 50, 60})
        ' Deleting the log first means the check below can only match text written during this
        ' start.
        File.Delete(NOAA_MIN_MAX_LOG)
        Demarre()
        Assert.NotNull(Ligne("20240115"))
        Assert.Null(Ligne("20240116"))
        Assert.Contains("champs data", File.ReadAllText(NOAA_MIN_MAX_LOG))
    End Sub

    <Fact>
    Sub Table_exists_referme_son_lecteur_et_un_INSERT_refuse_rend_False()
        Regle(Fenetre())
        Assert.True(Table_exists("minimaxibis"))
        Assert.True(Reader.IsClosed)
        ' The default record leaves its hour fields empty, so the server refuses the row and the
        ' function reports False instead of throwing.
        Assert.False(Insert_MiniMaxi(New _Datarecord_Jour With {.AMJ = "20240115"})) ' heures vides : INSERT refusé
    End Sub

    <Fact>
    Sub Sans_serveur_Test_Connection_renonce_sans_montrer_le_mot_de_passe()
        Dim f = Fenetre()
        Regle(f)
        f.Port.Text = "3307" ' personne n'écoute ici
        Dim message As String = Nothing
        ' The modal message boxes run their own message loop, so this timer still ticks; each tick
        ' keeps the text of the open box and closes it so that the retries can go on.
        Dim t As New Timer With {.Interval = 500}
        AddHandler t.Tick, Sub()
                               For Each b In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "MessageBoxForm").ToList()
                                   message = CStr(b.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(b))
                                   b.Close()
                               Next
                           End Sub
        t.Start()
        Assert.False(f.Test_Connection()) ' 60 essais, environ 3 minutes
        t.Stop()
        Assert.Contains("PWD=****;", message)
        Assert.DoesNotContain("PWD=minimaxi", message)
    End Sub

    <Fact>
    Sub Test_Connection_ouvre_puis_referme_la_connexion()
        Dim f = Fenetre()
        Regle(f)
        Assert.True(f.Test_Connection())
        Assert.Equal(ConnectionState.Closed, db_D.State)
    End Sub
End Class
