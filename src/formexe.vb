' Runs a Windows Forms window that sits in the tray and repeats a database load over ODBC on a
' timer. The connection settings live in shared module fields. The text boxes mirror those fields,
' and Ecrit_db and Lit_db save and restore them line by line in a fixed order. On load the form
' lists the ODBC drivers, restores the settings, applies the interface language and, when
' automatic mode is set, calls Lance. Lance does a first load, then Timer1 repeats the connect,
' litDB.Litdb, disconnect cycle, guarded by the status flag, while TX shows a countdown to the
' next cycle. Messages come in three language sets, and trad copies one set into the active trad_
' fields.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.Odbc


''' <summary>
''' Main window: it holds the settings form, the tray icon, the language menus and the two timers
''' that pace the loads.
''' </summary>
Public Class formexe
    ''' <summary>
    ''' Entry points of the Windows ODBC driver manager. SQLDataSources fills caller-supplied string
    ''' buffers with a data source name and description and returns their lengths through the ByRef
    ''' arguments.
    ''' </summary>
    Private Declare Function SQLAllocEnv Lib "OdbC32.DLL" (ByRef env As Integer) As Short
    Private Declare Function SQLDataSources Lib "OdbC32.DLL" (ByVal henv As Integer, ByVal fDirection As Short, ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As String, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
    ''' <summary>
    ''' ODBC return code for success and the direction flag that asks SQLDataSources for the next
    ''' entry.
    ''' </summary>
    Const SQL_SUCCESS As Integer = 0
    Const SQL_FETCH_NEXT As Integer = 1
    ''' <summary>
    ''' French message set. Each _fr, _es and _en field with the same number carries the same
    ''' message, and trad picks one set into the unsuffixed fields.
    ''' </summary>
    Public trad_1_fr As String = "Minimaxi pour sondes agricoles"
    Public trad_2_fr As String = "Répertoire non renseigné"
    Public trad_3_fr As String = "Altitude non renseignée"
    Public trad_err_fr As String = "Erreur"
    Public trad_4_fr As String = "Enregistrement du fichier INI"
    Public trad_5_fr As String = "Lancement VP2SQL le "
    Public trad_6_fr As String = "E&xit"
    Public trad_7_fr As String = "&Montrer"
    Public trad_8_fr As String = "Chargement Table Météo"
    Public trad_9_fr As String = "Choisissez votre répertoire"
    Public trad_10_fr As String = "Arrêt VP2SQL le "
    Public trad_11_fr As String = "Démarrage... "
    Public trad_12_fr As String = "Arrêt chargement... "
    Public trad_13_fr As String = "Aucun serveur sélectionné"
    Public trad_14_fr As String = "Aucun port sélectionné"
    Public trad_15_fr As String = "Aucune table sélectionnée"
    Public trad_16_fr As String = "Aucun utilisateur sélectionné"
    Public trad_17_fr As String = "Aucun pilote sélectionné"
    Public trad_18_fr As String = "Aucune base de données sélectionnée"
    Public trad_19_fr As String = "Initialisation"
    Public trad_20_fr As String = "Traitement du fichier... "
    Public trad_21_fr As String = "Problème : " & vbCr & "Le fichier est indisponible data2sql.wlk " & vbCr & "Vous pouvez choisir un autre fichier" & vbCr & " voulez-vous continuer ?"
    Public trad_22_fr As String = "Fin du fichier... "
    Public trad_23_fr As String = "Lecture du fichier "

    Public trad_1_es As String = "Minimaxi cargando para sondeos agrícolas"
    Public trad_2_es As String = "Directorio no especificado"
    Public trad_3_es As String = "Altitud no especificada"
    Public trad_err_es As String = "Error"
    Public trad_4_es As String = "Grabación de archivos INI"
    Public trad_5_es As String = "Iniciar VP2SQL"
    Public trad_6_es As String = "S&alir"
    Public trad_7_es As String = "&Mostrar"
    Public trad_8_es As String = " Cargando tabla meteorológica "
    Public trad_9_es As String = "Elige tu directorio"
    Public trad_10_es As String = "Detener VP2SQL el"
    Public trad_11_es As String = "Comienzo... "
    Public trad_12_es As String = "Deje de cargar ..."
    Public trad_13_es As String = "Ningún servidor seleccionado"
    Public trad_14_es As String = "Ningún puerto seleccionado"
    Public trad_15_es As String = "Ninguna tabla seleccionada"
    Public trad_16_es As String = "Ningún usuario seleccionado"
    Public trad_17_es As String = "Ningún controlador seleccionado"
    Public trad_18_es As String = "Ninguna seleccionó ninguna base de datos"
    Public trad_19_es As String = "Inicialización"
    Public trad_20_es As String = "procesamiento de archivos"
    Public trad_21_es As String = "Problema:" & vbCr & "El archivo no está disponible data2sql.wlk" & vbCr & "Puedes elegir otro archivo" & vbCr & "¿te gustaría continuar?"
    Public trad_22_es As String = "Fin del archivo ..."
    Public trad_23_es As String = "Leyendo el archivo"
    
    Public trad_1_en As String = "Minimaxi loading for agricultural probes"
    Public trad_2_en As String = "Directory not specified"
    Public trad_3_en As String = "Altitude not specified"
    Public trad_err_en As String = "Error"
    Public trad_4_en As String = "INI file registration"
    Public trad_5_en As String = "Launch VP2SQL on"
    Public trad_6_en As String = "E&xit"
    Public trad_7_en As String = "&Show"
    Public trad_8_en As String = "Loading Weather Table"
    Public trad_9_en As String = "Choose your directory"
    Public trad_10_en As String = "Stop VP2SQL on"
    Public trad_11_en As String = "Start-up... "
    Public trad_12_en As String = "Stop loading ..."
    Public trad_13_en As String = "No server selected"
    Public trad_14_en As String = "No port selected"
    Public trad_15_en As String = "No table selected"
    Public trad_16_en As String = "No user selected"
    Public trad_17_en As String = "No driver selected"
    Public trad_18_en As String = "No database selected"
    Public trad_19_en As String = "Initialization"
    Public trad_20_en As String = "File processing..."
    Public trad_21_en As String = "Problem:" & vbCr & "File is unavailable data2sql.wlk" & vbCr & "You can choose another file" & vbCr & "would you like to continue?"
    Public trad_22_en As String = "End of file ..."
    Public trad_23_en As String = "File reading"

    ''' <summary>
    ''' Active messages read by the rest of the form. They stay Nothing until trad runs with a
    ''' recognised I_lang.
    ''' </summary>
    Public trad_1 As String
    Public trad_2 As String
    Public trad_3 As String
    Public trad_err As String
    Public trad_4 As String
    Public trad_5 As String
    Public trad_6 As String
    Public trad_7 As String
    Public trad_8 As String
    Public trad_9 As String
    Public trad_10 As String
    Public trad_11 As String
    Public trad_12 As String
    Public trad_13 As String
    Public trad_14 As String
    Public trad_15 As String
    Public trad_16 As String
    Public trad_17 As String
    Public trad_18 As String
    Public trad_19 As String
    Public trad_20 As String
    Public trad_21 As String
    Public trad_22 As String
    Public trad_23 As String
    Public trad_24 As String

    ''' <summary>
    ''' Start of the current countdown period. Tx_Tick measures elapsed seconds from it, and it is
    ''' reset when the countdown runs out or a Timer1 load begins.
    ''' </summary>
    Private date2 As Date = Now
    ''' <summary>
    ''' Highest tstamp found in the data table by the last TestData call.
    ''' </summary>
    Private LastDataTstamp As ULong
    ''' <summary>
    ''' True while a load is in progress. Timer1_Tick skips its work while it is set, and Lance
    ''' holds it during its own first load.
    ''' </summary>
    Private status As Boolean

    ' Verifie la validité des entrées dans le parametrage
    Private Function Valide_entree() As Boolean
        ' Stays False unless every check passes, so the first empty field shows its message and
        ' makes the function return False.
        Dim cs As Boolean = False
        If Host.Text = "" Then
            MsgBox(trad_13, vbCritical, trad_err)
        Else
            If Port.Text = "" Then
                MsgBox(trad_14, vbCritical, trad_err)
            Else
                If database.Text = "" Then
                    MsgBox(trad_18, vbCritical, trad_err)
                Else
                    If user.Text = "" Then
                        MsgBox(trad_16, vbCritical, trad_err)
                    Else
                        ' An empty driver list has no SelectedItem, so ToString throws. The catch
                        ' reports the missing driver, and Exit Function returns the default False.
                        Try
                            Dim ss As String = Me.driver.SelectedItem.ToString
                        Catch ex As Exception
                            MsgBox(trad_17, vbCritical, trad_err)
                            Exit Function
                        End Try
                        ' Affectation des variables output
                        I_host = Host.Text
                        I_port = Port.Text
                        I_user = user.Text
                        ' The same read already succeeded above, so this catch only guards the
                        ' assignment.
                        Try
                            I_drv = Me.driver.SelectedItem.ToString
                        Catch ex As Exception

                        End Try

                        I_pw = PW.Text
                        D_db = database.Text
                        cs = True
                    End If
                End If
            End If
        End If
        Return cs
    End Function
    ''' <summary>
    ''' Writes the nine settings one per line, in the order Lit_db reads them back. Any change to
    ''' the order must be made in both methods. File number 1 is shared with Lit_db, so the two must
    ''' never overlap.
    ''' </summary>
    Private Sub Ecrit_db()
        FileOpen(1, NOAA_MIN_MAX_DB, OpenMode.Output)
        PrintLine(1, I_host)
        PrintLine(1, I_port)
        PrintLine(1, I_drv)
        PrintLine(1, I_user)
        PrintLine(1, I_pw)
        PrintLine(1, D_db)
        PrintLine(1, I_Table)
        PrintLine(1, I_auto)
        PrintLine(1, I_Frequence)
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Restores the settings written by Ecrit_db. A missing file leaves everything untouched, and a
    ''' short or malformed file keeps the values read so far plus the earlier contents of the
    ''' remaining fields.
    ''' </summary>
    Public Sub Lit_db()
        Try
            FileOpen(1, NOAA_MIN_MAX_DB, OpenMode.Input)
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            I_host = LineInput(1)
            I_port = LineInput(1)
            I_drv = LineInput(1)
            I_user = LineInput(1)
            I_pw = LineInput(1)
            D_db = LineInput(1)
            I_Table = LineInput(1)
            ' The Boolean was written as its text form (True/False), which CBool parses back.
            I_auto = CBool(LineInput(1))
            I_Frequence = CDec(LineInput(1))
        Catch ex As Exception

        End Try
        FileClose(1)
        Host.Text = I_host
        Port.Text = I_port
        ' This only matches when Drivers has already filled the list, which is why NOAA_Load calls
        ' Drivers first.
        driver.SelectedItem = I_drv
        user.Text = I_user
        PW.Text = I_pw
        database.Text = D_db
        AutomatiqueToolStripMenuItem.Checked = I_auto
        ' Setting the value raises Frequence_ValueChanged when it differs, which also recomputes
        ' xInit.
        Frequence.Value = I_Frequence
        ' Frequency is in minutes. For example, 5 gives 5 × 60000 = 300000 ms between Timer1
        ' ticks.
        Timer1.Interval = Convert.ToInt32(I_Frequence * 60000)
        Application.DoEvents()
    End Sub
    Private Sub Driver_SelectedIndexChanged(sender As Object, e As EventArgs) Handles driver.SelectedIndexChanged
        I_drv = driver.SelectedItem.ToString
    End Sub
    ''' <summary>
    ''' Fills the driver list with the installed ODBC drivers whose names begin with "My". On a
    ''' 64-bit process it first reads the Wow6432Node view (32-bit drivers) and then the native key,
    ''' so a name present in both appears twice.
    ''' </summary>
    Public Sub Drivers()
        Dim currentKey As String = ""
        Dim Data_Names As IList = Nothing

        Try
            If Environment.Is64BitProcess Then
                Data_Names = Nothing
                'You need to check if your current process is 32 or 64 bit *****
                currentKey = "SOFTWARE\Wow6432Node\ODBC\ODBCINST.INI\ODBC Drivers" ' Source Name(Access Key)

                ' A missing key makes OpenSubKey return Nothing. GetValueNames then throws, and
                ' the catch skips that key.
                Data_Names = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(currentKey).GetValueNames ' Get Names of ValueName

                For Each st1 As String In Data_Names ' You can convert Registrykey to string by using "As String"
                    ' A value name shorter than two characters makes Substring throw, which ends
                    ' the scan of this key at that point.
                    If st1.Substring(0, 2) = "My" Then
                        driver.Items.Add(st1)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Try
            currentKey = "SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers" ' Source Name(Access Key)

            Data_Names = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(currentKey).GetValueNames ' Get Names of ValueNames

            For Each st1 As String In Data_Names ' You can convert Registrykey to string by using "As String"
                If st1.Substring(0, 2) = "My" Then
                    driver.Items.Add(st1)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Switches the menu state between running and idle and returns its argument unchanged.
    ''' </summary>
    Function IsRunning(xrunning As Boolean) As Boolean

        If xrunning Then
            Cache_Menu()
        Else
            Montre_Menu()
        End If
        Return xrunning

    End Function
    ''' <summary>
    ''' Idle state: settings, start and quit are usable, and stop is not.
    ''' </summary>
    Private Sub Montre_Menu()
        AutomatiqueToolStripMenuItem.Enabled = True
        DémarrerToolStripMenuItem.Enabled = True
        QuitteToolStripMenuItem.Enabled = True
        ArrêterToolStripMenuItem.Enabled = False
    End Sub
    ''' <summary>
    ''' Running state: only stop is usable, so the settings can't change during a run.
    ''' </summary>
    Private Sub Cache_Menu()
        AutomatiqueToolStripMenuItem.Enabled = False
        DémarrerToolStripMenuItem.Enabled = False
        QuitteToolStripMenuItem.Enabled = False
        ArrêterToolStripMenuItem.Enabled = True
    End Sub
    ''' <summary>
    ''' IsRunning(False) already calls Montre_Menu, so the menus end up in the idle state either
    ''' way.
    ''' </summary>
    Private Sub Arrete()
        IsRunning(False)
        TX.Stop()
        Montre_Menu()
        D_DéConnexion_db()
    End Sub
    ''' <summary>
    ''' Ticks the menu item that matches the stored language code and then applies it. With any code
    ''' other than fr, en or es, no item is ticked and trad leaves the active messages unset.
    ''' </summary>
    Private Sub ChargeLang()
        If I_lang = "fr" Then
            FrançaisToolStripMenuItem.Checked = True
            AnglaisToolStripMenuItem.Checked = False
            EspagnolToolStripMenuItem.Checked = False

        End If
        If I_lang = "en" Then
            FrançaisToolStripMenuItem.Checked = False
            AnglaisToolStripMenuItem.Checked = True
            EspagnolToolStripMenuItem.Checked = False

        End If
        If I_lang = "es" Then
            FrançaisToolStripMenuItem.Checked = False
            AnglaisToolStripMenuItem.Checked = False
            EspagnolToolStripMenuItem.Checked = True

        End If
        set_lang()
    End Sub


    ''' <summary>
    ''' Checked is forced to True before the test, so the branch always runs even when the item was
    ''' already ticked. The other two language handlers follow the same pattern.
    ''' </summary>
    Private Sub FrançaisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrançaisToolStripMenuItem.Click
        FrançaisToolStripMenuItem.Checked = True
        Try
            If FrançaisToolStripMenuItem.Checked Then
                I_lang = "fr"
                AnglaisToolStripMenuItem.Checked = False
                EspagnolToolStripMenuItem.Checked = False
                set_lang()

            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub AnglaisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnglaisToolStripMenuItem.Click
        AnglaisToolStripMenuItem.Checked = True
        Try
            If AnglaisToolStripMenuItem.Checked Then
                I_lang = "en"
                FrançaisToolStripMenuItem.Checked = False
                EspagnolToolStripMenuItem.Checked = False

                set_lang()

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EspagnolToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EspagnolToolStripMenuItem.Click
        EspagnolToolStripMenuItem.Checked = True
        Try
            ' A Checked state converts to True here, so this test behaves like the Checked tests
            ' in the other handlers.
            If EspagnolToolStripMenuItem.CheckState Then
                I_lang = "es"
                AnglaisToolStripMenuItem.Checked = False
                FrançaisToolStripMenuItem.Checked = False

                set_lang()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Relabels the controls from the resources, saves the settings through Ecrit_db, then loads
    ''' the message set. It always returns True.
    ''' </summary>
    Private Function set_lang() As Boolean
        LangMe(I_lang, Me)
        Ecrit_db()
        trad()
        Return True
    End Function
    ''' <summary>
    ''' Applies localised resources to each top-level menu item and to the first level of their
    ''' drop-down items. Deeper drop-down levels are not relabelled. The outer loop runs the same
    ''' inner work once per top-level item, so a menu with N top items is processed N times.
    ''' </summary>
    Public Sub GetMenus(objControl As Control)
        Dim Menu As MenuStrip = DirectCast(objControl, MenuStrip)
        For Each Current As ToolStripItem In Menu.Items
            Dim res As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
            Dim menues As New List(Of ToolStripMenuItem)
            ' GetMenues collects every menu item recursively into menues, but only the resources
            ' applied around it change the display.
            For Each item As ToolStripMenuItem In Menu.Items
                GetMenues(item, menues)
                res.ApplyResources(Current, Current.Name, New System.Globalization.CultureInfo(I_lang))
            Next

            For Each mainmenu As ToolStripMenuItem In Menu.Items
                For kk As Integer = 0 To mainmenu.DropDownItems.Count - 1
                    Dim xres As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
                    xres.ApplyResources(mainmenu.DropDownItems(kk), mainmenu.DropDownItems(kk).Name, New System.Globalization.CultureInfo(I_lang))
                Next
            Next

        Next
    End Sub
    ''' <summary>
    ''' Same relabelling as GetMenus without the recursive collection: top-level items, then the
    ''' first drop-down level of each.
    ''' </summary>
    Public Sub GetMenus1(objControl As Control)
        Dim Menu As MenuStrip = DirectCast(objControl, MenuStrip)
        For Each Current As ToolStripItem In Menu.Items
            Dim res As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
            res.ApplyResources(Current, Current.Name, New System.Globalization.CultureInfo(I_lang))
            For Each mainmenu As ToolStripMenuItem In Menu.Items
                For kk As Integer = 0 To mainmenu.DropDownItems.Count - 1
                    Dim xres As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
                    xres.ApplyResources(mainmenu.DropDownItems(kk), mainmenu.DropDownItems(kk).Name, New System.Globalization.CultureInfo(I_lang))
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Depth-first walk that adds Current, then every ToolStripMenuItem beneath it, to menues.
    ''' Separators and other item types are skipped, along with anything below them.
    ''' </summary>
    Public Sub GetMenues(Current As ToolStripMenuItem, ByRef menues As List(Of ToolStripMenuItem))
        menues.Add(Current)
        For Each item As ToolStripItem In Current.DropDownItems
            If TypeOf item Is ToolStripMenuItem Then
                GetMenues(DirectCast(item, ToolStripMenuItem), menues)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reapplies the form's resources for the given culture to each control by its Name. It
    ''' descends through GroupBox and Panel containers down to four levels below the form. Controls
    ''' nested deeper keep their old text.
    ''' </summary>
    Public Sub LangMe(lang As String, form As Object)
        Try
            For Each ctrl As Control In Me.Controls
                Console.WriteLine(ctrl.Name)
                Dim res As New System.ComponentModel.ComponentResourceManager(GetType(formexe))
                ' Resources are looked up under the control's Name, so renaming a control without
                ' updating the resource files leaves it untranslated.
                res.ApplyResources(ctrl, ctrl.Name, New System.Globalization.CultureInfo(lang))
                If TypeOf ctrl Is MenuStrip Then GetMenus(ctrl)
                If TypeOf ctrl Is GroupBox Or TypeOf ctrl Is Panel Then
                    For Each sctrl As Control In ctrl.Controls
                        res.ApplyResources(sctrl, sctrl.Name, New System.Globalization.CultureInfo(lang))
                        If TypeOf sctrl Is GroupBox Or TypeOf sctrl Is Panel Then
                            For Each ctrll As Control In sctrl.Controls
                                res.ApplyResources(ctrll, ctrll.Name, New System.Globalization.CultureInfo(lang))
                                If TypeOf ctrll Is GroupBox Or TypeOf ctrll Is Panel Then
                                    For Each sctrll As Control In ctrll.Controls
                                        res.ApplyResources(sctrll, sctrll.Name, New System.Globalization.CultureInfo(lang))
                                        If TypeOf sctrll Is GroupBox Or TypeOf sctrll Is Panel Then
                                            For Each sssctrl As Control In sctrll.Controls
                                                res.ApplyResources(sssctrl, sssctrl.Name, New System.Globalization.CultureInfo(lang))
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Copies the selected language's messages into the active trad_ fields. Only fr, es and en are
    ''' handled, and any other code leaves the fields as they were.
    ''' </summary>
    Public Sub trad()
        If I_lang = "fr" Then
            trad_1 = trad_1_fr
            trad_2 = trad_2_fr
            trad_3 = trad_3_fr
            trad_err = trad_err_fr
            trad_4 = trad_4_fr
            trad_5 = trad_5_fr
            trad_6 = trad_6_fr
            trad_7 = trad_7_fr
            trad_8 = trad_8_fr
            trad_9 = trad_9_fr
            trad_10 = trad_10_fr
            trad_11 = trad_11_fr
            trad_12 = trad_12_fr
            trad_13 = trad_13_fr
            trad_14 = trad_14_fr
            trad_15 = trad_15_fr
            trad_16 = trad_16_fr
            trad_17 = trad_17_fr
            trad_18 = trad_18_fr
            trad_19 = trad_19_fr
            trad_20 = trad_20_fr
            trad_21 = trad_21_fr
            trad_22 = trad_22_fr
            trad_23 = trad_23_fr
        End If
        If I_lang = "es" Then
            trad_1 = trad_1_es
            trad_2 = trad_2_es
            trad_3 = trad_3_es
            trad_err = trad_err_es
            trad_4 = trad_4_es
            trad_5 = trad_5_es
            trad_6 = trad_6_es
            trad_7 = trad_7_es
            trad_8 = trad_8_es
            trad_9 = trad_9_es
            trad_10 = trad_10_es
            trad_11 = trad_11_es
            trad_12 = trad_12_es
            trad_13 = trad_13_es
            trad_14 = trad_14_es
            trad_15 = trad_15_es
            trad_16 = trad_16_es
            trad_17 = trad_17_es
            trad_18 = trad_18_es
            trad_19 = trad_19_es
            trad_20 = trad_20_es
            trad_21 = trad_21_es
            trad_22 = trad_22_es
            trad_23 = trad_23_es
        End If

        If I_lang = "en" Then
            trad_1 = trad_1_en
            trad_2 = trad_2_en
            trad_3 = trad_3_en
            trad_err = trad_err_en
            trad_4 = trad_4_en
            trad_5 = trad_5_en
            trad_6 = trad_6_en
            trad_7 = trad_7_en
            trad_8 = trad_8_en
            trad_9 = trad_9_en
            trad_10 = trad_10_en
            trad_11 = trad_11_en
            trad_12 = trad_12_en
            trad_13 = trad_13_en
            trad_14 = trad_14_en
            trad_15 = trad_15_en
            trad_16 = trad_16_en
            trad_17 = trad_17_en
            trad_18 = trad_18_en
            trad_19 = trad_19_en
            trad_20 = trad_20_en
            trad_21 = trad_21_en
            trad_22 = trad_22_en
            trad_23 = trad_23_en
        End If

    End Sub

    Private Sub SetIcone()
        NotifyIcon2.Icon = My.Resources.noaa
        NotifyIcon2.Visible = True
        NotifyIcon2.Text = trad_1
        NotifyIcon2.Visible = False
        NotifyIcon2.Icon = My.Resources.noaa
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon restores a minimised window and brings it to the front.
    ''' </summary>
    Private Sub NotifyIcon2_DoubleClick(Sender As Object, e As EventArgs) Handles NotifyIcon2.DoubleClick

        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Normal
        End If
        Activate()
        Show()


    End Sub

    ''' <summary>
    ''' A single click only re-shows the window when it is hidden and leaves the tray icon as it is.
    ''' </summary>
    Private Sub NotifyIcon2_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon2.MouseClick
        If Not (MyBase.Visible) Then
            MyBase.Visible = True
            WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
    End Sub
    Private Sub AProposToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AProposToolStripMenuItem.Click
        Try
            Dim ss As String = "Application: " & My.Application.Info.AssemblyName & vbCrLf
            ' My.Application.Deployment is only available when the program was installed through
            ' ClickOnce. Otherwise it throws, and the catch shows the fallback message.
            ss += "Version: " & My.Application.Deployment.CurrentVersion.ToString & vbCrLf
            ss += "Path: " & System.Windows.Forms.Application.StartupPath & vbCrLf
            ss += "Company: " & System.Windows.Forms.Application.CompanyName & vbCrLf
            ss += "Product: " & System.Windows.Forms.Application.ProductName & vbCrLf
            MessageBox.Show(ss)
        Catch ex As Exception
            MessageBox.Show("Ne fonctionne pas en mode debug")
        End Try
    End Sub

    Private Sub VisualiseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisualiseToolStripMenuItem.Click
        ' Opens the log in Notepad without waiting for it to close.
        Shell("notepad.exe " & NOAA_MIN_MAX_LOG, AppWinStyle.MaximizedFocus, False)
    End Sub

    Private Sub EffaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EffaceToolStripMenuItem.Click

        ' A cancelled confirmation or a log already gone throws; the log is then left as it is.
        Try
            My.Computer.FileSystem.DeleteFile(NOAA_MIN_MAX_LOG, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The order matters: the driver list must exist before Lit_db selects the saved driver.
    ''' ChargeLang then relabels the form and saves the settings just read. Only after that may
    ''' automatic mode call Lance.
    ''' </summary>
    Private Sub NOAA_Load(sender As Object, e As EventArgs) Handles Me.Load
        NotifyIcon2.Icon = My.Resources.noaa
        NotifyIcon2.Visible = True
        NotifyIcon2.Text = "Chargement radiations et vent"
        NotifyIcon2.Visible = False
        NotifyIcon2.Icon = My.Resources.noaa
        Drivers()
        Lit_db()
        ChargeLang()
        If I_auto Then
            Lance()
        End If
        ShowIcon = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
    End Sub

    ''' <summary>
    ''' Adds a window class style to the standard parameters so Windows shows the window without an
    ''' active close button. Leaving the program goes through the Quit menu and Quitte_prog instead.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim obj_Params As CreateParams = MyBase.CreateParams
            ' Prendre les propriétés standard
            obj_Params.ClassStyle = obj_Params.ClassStyle Or formexe.CP_NOCLOSE_BUTTON
            ' Ajouter le style CP_NOCLOSE_BUTTON
            Return obj_Params ' Retourner les propriétés
        End Get
    End Property
    ''' <summary>
    ''' Win32 class style CS_NOCLOSE.
    ''' </summary>
    Private Const CP_NOCLOSE_BUTTON As Integer = &H200

    ''' <summary>
    ''' Formats a count of seconds as minutes:seconds. For 125, 125 \ 60 = 2 and the remainder is 5;
    ''' adding 100 gives 105, whose last two digits "05" yield "2:05". A negative count makes
    ''' Substring throw, and the function then returns "00".
    ''' </summary>
    Function Secheure(ByVal sec As Integer) As String
        Dim resto As Integer
        Dim seconde As String = "00"
        Try
            resto = sec - (sec \ 60) * 60 'modulo
            ' Adding 100 forces a three-digit number, so characters 1–2 are always a zero-padded
            ' two-digit second count for 0–59.
            resto = resto + 100
            seconde = resto.ToString.Substring(1, 2)
            Return (sec \ 60) & ":" + seconde
        Catch xe As Exception
            Exit Try
        End Try
        Secheure = seconde
    End Function
    ''' <summary>
    ''' Updates the countdown once per TX tick. The seconds elapsed since date2 are converted to
    ''' Integer and subtracted from xInit. With xInit = 300 and 120 s elapsed, x = 180 and the label
    ''' shows "3:00".
    ''' </summary>
    Private Sub Tx_Tick(sender As Object, e As EventArgs) Handles TX.Tick
        Dim date1 As Date
        date1 = Now
        Dim ecoule As Integer
        Dim timediff As System.TimeSpan
        timediff = date1 - date2
        ecoule = timediff.TotalSeconds
        x = xInit - ecoule
        ' When the countdown reaches 1 or less, a new period starts from now so the display wraps
        ' back to the full interval.
        If x <= 1 Then
            date2 = Now
            x = xInit
        End If
        Tempo.Text = Secheure(x)
    End Sub
    ''' <summary>
    ''' Starts a run. It saves the settings, hides the idle menus, checks the minimaxibis table,
    ''' then does a first load with status set so Timer1_Tick stays idle meanwhile. Finally it shows
    ''' the newest stored day and releases the connection. The red and green images mark a load in
    ''' progress and a finished load.
    ''' </summary>
    Private Sub Lance()
        Ecrit_db()
        ControlBox = False
        Cache_Menu()
        minimaxivb.Table_exists("minimaxibis")
        Timer1.Start()
        Statut.Image = My.Resources.led_rouge
        Statut.Refresh()
        ArrêterToolStripMenuItem.Enabled = False
        Me.ControlBox = False
        D_Connexion_db()
        TestData()

        ' xInit is in seconds, so with Frequence = 5, xInit = 300 and the interval becomes 300000
        ' ms, the same value Lit_db computes.
        Timer1.Interval = xInit * 1000
        Timer1.Start()
        x = xInit
        TX.Start()
        status = True
        litDB.Litdb()
        Lit_dernier_jour()

        ' Rearranges the eight leading characters of last_amj_jour, read as year(4) month(2)
        ' day(2), into day/month/year. After a failed Lit_dernier_jour the placeholder gives
        ' "00/00/0000".
        Lastrec_noaa.Text = last_amj_jour.Substring(6, 2) & "/" & last_amj_jour.Substring(4, 2) & "/" & last_amj_jour.Substring(0, 4)
        status = False
        D_DéConnexion_db()
        Statut.Image = My.Resources.led_vert
        Statut.Refresh()
        ArrêterToolStripMenuItem.Enabled = True
    End Sub
    ''' <summary>
    ''' Reads the highest tstamp and a recdatetz value from the data table. It keeps the first four
    ''' characters as the year and the next two as the month. Every failure is absorbed, including
    ''' an empty table or a null value, so the function always returns True and leaves the fields
    ''' unchanged on error.
    ''' </summary>
    Public Function TestData() As Boolean
        Dim selectdata As String
        Try
            selectdata = "select max(tstamp) as tstamp,recdatetz from data ;"
            cmd = New OdbcCommand(selectdata, db_D)
            Reader = cmd.ExecuteReader
            Reader.Read()
            LastDataTstamp = CULng(Reader("tstamp"))
            Dim s1 As String = Reader("recdatetz")
            date_annee = s1.Substring(0, 4)
            date_mois = s1.Substring(4, 2)
            Reader.Close()
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Fetches the newest row of minimaxibis by its first column, tstamp, reconnecting first when
    ''' the connection is not open. On success it stores that row's tstamp and amj and returns True.
    ''' </summary>
    Public Function Lit_dernier_jour() As Boolean
        If db_D.State <> ConnectionState.Open Then
            D_Connexion_db()
        End If
        Dim selectdata As String
        selectdata = "select tstamp,amj from minimaxibis order by 1 desc limit 1 ;"
        cmd = New OdbcCommand(selectdata, db_D)
        Reader = cmd.ExecuteReader
        cmd.Dispose()
        ' With no row, Read returns False and the field access below throws. That sends control to
        ' the zero placeholders and a False result.
        Reader.Read()
        Try
            last_tstamp_jour = Reader("tstamp")
            last_amj_jour = Reader(1).ToString
            Reader.Close()
            Return True
        Catch ex As Exception
            last_tstamp_jour = "00000000000"
            last_amj_jour = "0000000000"
            Return False
        Finally
            Try
                Reader.Close()
            Catch ex As Exception
            End Try
        End Try
    End Function


    ''' <summary>
    ''' Each tick runs one connect, load, disconnect cycle unless one is already in progress.
    ''' Resetting date2 at the start keeps the TX countdown aligned with the actual load time.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Not (status) Then
            date2 = Now
            status = True
            Statut.Image = My.Resources.led_rouge
            Statut.Refresh()
            ArrêterToolStripMenuItem.Enabled = False
            Me.ControlBox = False
            D_Connexion_db()
            TestData()
            litDB.Litdb()
            status = False

            D_DéConnexion_db()
            Statut.Image = My.Resources.led_vert
            Statut.Refresh()
            ArrêterToolStripMenuItem.Enabled = True
            ControlBox = True
            ' Forces a collection after every cycle, once the connection is closed.
            GC.Collect()
        End If
    End Sub

    ''' <summary>
    ''' Frequence is in minutes and xInit in seconds, so 5 gives 300. Timer1.Interval only picks up
    ''' the new value the next time Lance runs.
    ''' </summary>
    Private Sub Frequence_ValueChanged(sender As Object, e As EventArgs) Handles Frequence.ValueChanged
        I_Frequence = Me.Frequence.Value
        xInit = Convert.ToInt32(Me.Frequence.Value) * 60

    End Sub

    ''' <summary>
    ''' The text-changed handlers keep the shared fields equal to the boxes, so Ecrit_db always
    ''' saves what is on screen.
    ''' </summary>
    Private Sub Database_TextChanged(sender As Object, e As EventArgs) Handles database.TextChanged
        D_db = database.Text
    End Sub

    Private Sub User_TextChanged(sender As Object, e As EventArgs) Handles user.TextChanged
        I_user = user.Text
    End Sub

    Private Sub PW_TextChanged(sender As Object, e As EventArgs) Handles PW.TextChanged
        I_pw = PW.Text
    End Sub

    Private Sub Port_TextChanged(sender As Object, e As EventArgs) Handles Port.TextChanged
        I_port = Port.Text
    End Sub

    Private Sub Host_TextChanged(sender As Object, e As EventArgs) Handles Host.TextChanged
        I_host = Host.Text
    End Sub

    ''' <summary>
    ''' Saves the settings before testing, so the values are stored whether or not the test
    ''' succeeds.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Ecrit_db()
        ' Affectation des variables output
        If Test_Connection() Then
            MsgBox("Connect. ok", vbInformation, "OK")
        End If
    End Sub

    Private Sub QuitteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitteToolStripMenuItem.Click
        Quitte_prog()
    End Sub

    Private Sub DémarrerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DémarrerToolStripMenuItem.Click
        Lance()
    End Sub

    ''' <summary>
    ''' Stops both timers and the connection and shows the idle state. The black image marks a
    ''' stopped run, unlike the red and green of a load in progress or finished.
    ''' </summary>
    Private Sub ArrêterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArrêterToolStripMenuItem.Click
        ControlBox = True
        Montre_Menu()
        Timer1.Stop()
        TX.Stop()
        D_DéConnexion_db()
        Statut.Image = My.Resources.led_noire
        Statut.Refresh()
    End Sub

    ''' <summary>
    ''' Bound to CheckStateChanged, so it also runs when Lit_db ticks the item from the saved file,
    ''' not only on a click.
    ''' </summary>
    Private Sub AutomatiqueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutomatiqueToolStripMenuItem.CheckStateChanged
        I_auto = AutomatiqueToolStripMenuItem.Checked
    End Sub
    Private Sub Charge()

    End Sub

    Private Sub CacherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CacherToolStripMenuItem.Click
        NotifyIcon2.Visible = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Minimising hides the window, leaving only the tray icon.
    ''' </summary>
    Private Sub Formexe_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Select Case MyBase.WindowState
            Case FormWindowState.Minimized
                Me.Hide()
                NotifyIcon2.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' End terminates the process at once, without saving the settings or closing the connection as
    ''' Quitte_prog does.
    ''' </summary>
    Private Sub MenuItem1_Click(sender As Object, e As EventArgs) Handles MenuItem1.Click
        End
    End Sub

    Private Sub MenuItem2_Click(sender As Object, e As EventArgs) Handles MenuItem2.Click
        MyBase.Show()
        NotifyIcon2.Visible = False
        WindowState = System.Windows.Forms.FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' Returns True only when the fields pass Valide_entree and the connection opens. An open
    ''' connection is closed again, so the test leaves no connection behind.
    ''' </summary>
    Public Function Test_Connection() As Boolean
        Dim Connexion_ok = False
        If Not (Valide_entree()) Then
            Return Connexion_ok
        End If
        If Not (D_Connexion_db()) Then
        Else
            If db_D.State = ConnectionState.Open Then
                Connexion_ok = True
                D_DéConnexion_db()
            End If
        End If

        Return Connexion_ok
    End Function
    ''' <summary>
    ''' Shutdown sequence: it removes the tray icon, saves the settings and closes the connection.
    ''' Each step's errors are absorbed so the process always reaches Application.Exit and End.
    ''' </summary>
    Public Sub Quitte_prog()
        Try
            Shell_NotifyIcon(SUPPRIME, IconeT)
            Ecrit_db()
            Try
                D_DéConnexion_db()
            Catch ex As Exception
            End Try
            Application.DoEvents()
        Catch ex As Exception

        End Try
        Application.Exit()
        End
    End Sub


End Class
