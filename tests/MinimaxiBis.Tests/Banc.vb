' Banc d'essai : fenêtre du programme, fichiers de réglages et de log dans un dossier temporaire,
' et la base meteo_test que stubs/setup.sh crée sur cette machine.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Banc
    Public ReadOnly Dossier As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "minimaxibis-tests")).FullName
    Public Const Pilote As String = "MyMariaDB"

    ''' <summary>
    ''' Ferme la fenêtre par défaut du programme et en ouvre une neuve (Load : Drivers, Lit_db, ChargeLang).
    ''' </summary>
    Function Fenetre() As formexe
        NOAA_MIN_MAX_DB = Path.Combine(Dossier, "MINIMAXI_BIS.DB")
        NOAA_MIN_MAX_LOG = Path.Combine(Dossier, "MINIMAXI_BIS.LOG")
        My.MyProject.Forms.formexe = Nothing
        Dim f As formexe = My.MyProject.Forms.formexe
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Remplit les réglages comme l'utilisateur, pour la base de test.
    ''' </summary>
    Sub Regle(f As formexe)
        f.Host.Text = "127.0.0.1"
        f.Port.Text = "3306"
        f.database.Text = "meteo_test"
        f.user.Text = "minimaxi"
        f.PW.Text = "minimaxi"
        f.driver.SelectedItem = Pilote
    End Sub

    Function Connexion() As OdbcConnection
        Dim c As New OdbcConnection("Driver={" & Pilote & "};Server=127.0.0.1;Port=3306;Database=meteo_test;Uid=minimaxi;PWD=minimaxi;option=3;")
        c.Open()
        Return c
    End Function

    Function Sql(texte As String, ParamArray valeurs() As Object) As Object
        Using c = Connexion(), cmd As New OdbcCommand(texte, c)
            For Each v In valeurs
                cmd.Parameters.AddWithValue("?", v)
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Un relevé de la station : heure locale hhmm du jour amj, températures t() et humidités h() des sondes 1 à 4.
    ''' </summary>
    Sub Releve(tstamp As Long, amj As String, hhmm As String, t() As Object, h() As Object)
        Sql("INSERT INTO data VALUES (?,?,?,?,?,?,?,?,?,?,?)", tstamp, CLng(amj & hhmm), amj, t(0), t(1), t(2), t(3), h(0), h(1), h(2), h(3))
    End Sub

    Function Ligne(amj As String) As Dictionary(Of String, Object)
        Using c = Connexion(), cmd As New OdbcCommand("SELECT * FROM minimaxibis WHERE AMJ = ?", c)
            cmd.Parameters.AddWithValue("?", amj)
            Using r = cmd.ExecuteReader()
                If Not r.Read() Then Return Nothing
                Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i = 0 To r.FieldCount - 1
                    d(r.GetName(i)) = r(i)
                Next
                Return d
            End Using
        End Using
    End Function
End Module
