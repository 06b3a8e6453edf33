' Holds the state and helpers shared by the whole program: connection settings, one shared ODBC
' connection with its command and reader, and the day record that carries minimum and maximum
' values for four numbered temperature and humidity pairs. D_Connexion_db builds its connection
' string from the I_* and D_db fields, so those fields must be filled before it is called. Other
' modules then run their SQL through db_D and cmd. Log, the date conversions and the Win32
' declarations for the tray icon, the message pump and Sleep support that work.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math

Imports System.Data
Imports System.Data.Odbc
Imports System.Text

Module Module1
    ''' <summary>
    ''' One extreme reading: the value, its Unix timestamp, its local date as text and its hour.
    ''' </summary>
    Public Structure _HMiniMaxi
        Dim Tstamp As ULong ' date dans timestamptz
        Dim recdatetz As String
        Dim Heure As String
        Dim valeur As Single
    End Structure

    ''' <summary>
    ''' Holds one day's record. Each of the four numbered pairs has a T and an H slot, and each slot
    ''' keeps a minimum and a maximum, which gives the 16 extremes that Insert_MiniMaxi writes. AMJ
    ''' is read as yyyyMMdd when it is split for display.
    ''' </summary>
    Public Structure _Datarecord_Jour
        Dim Tstamp As ULong
        Dim recdateUTC As String
        Dim recdateTZ As String
        Dim AMJ As String
        Dim gMax_T1 As _HMiniMaxi
        Dim gMin_T1 As _HMiniMaxi
        Dim gMin_H1 As _HMiniMaxi
        Dim gMax_H1 As _HMiniMaxi
        Dim gMax_T2 As _HMiniMaxi
        Dim gMin_T2 As _HMiniMaxi
        Dim gMin_H2 As _HMiniMaxi
        Dim gMax_H2 As _HMiniMaxi
        Dim gMax_T3 As _HMiniMaxi
        Dim gMin_T3 As _HMiniMaxi
        Dim gMin_H3 As _HMiniMaxi
        Dim gMax_H3 As _HMiniMaxi
        Dim gMax_T4 As _HMiniMaxi
        Dim gMin_T4 As _HMiniMaxi
        Dim gMin_H4 As _HMiniMaxi
        Dim gMax_H4 As _HMiniMaxi
    End Structure

    Public I_Table As String
    Public I_pw As String
    Public I_drv As String
    Public I_port As String
    Public I_host As String
    Public I_user As String
    Public D_db As String
    Public I_lang As String = "fr"
    Public I_auto As Boolean
    Public I_Frequence As Decimal
    Public AMJ As String ' Année Mois Jour dernier enregistrement noaa excecuté
    Public IconeT As IconeTray   '| Icone dans Tsystray
    Public Station As String
    ''' <summary>
    ''' Shared connection. D_Connexion_db replaces it with a new object and sets it to Nothing after
    ''' 60 failed attempts, so callers must test for Nothing before they use it.
    ''' </summary>
    Public db_D As New OdbcConnection
    Public cmd As OdbcCommand    '| Commande SQL
    Public Reader As OdbcDataReader '| Jeu d'enregistrement
    Public oldtstamp As ULong
    Public DataRecord_Jour() As _Datarecord_Jour
    Public annee As String
    Public mois As String
    Public jour As String
    Public Iz As Integer
    Public xInit As Integer
    Public x As Integer ' secondes restantes du compte à rebours
    ''' <summary>
    ''' AJOUT, MODIF and SUPPRIME are the add, modify and delete actions for Shell_NotifyIcon.
    ''' MESSAGE, Icone and TIP are the uFlags bits saying which IconeTray fields are valid. The
    ''' &amp;H20x values are Windows mouse message codes, and the PM_ values are PeekMessage removal
    ''' options.
    ''' </summary>
    Public Const AJOUT = &H0
    ' Type ajout d'une icone dans le systray
    Public Const MODIF = &H1
    Public Const SUPPRIME = &H2
    Public Const MOUSEMOVE = &H200
    Public Const MESSAGE = &H1
    Public Const Icone = &H2
    Public Const TIP = &H4
    Public Const DOUBLE_CLICK_GAUCHE = &H203
    Public Const BOUTON_GAUCHE_POUSSE = &H201
    Public Const BOUTON_GAUCHE_LEVE = &H202
    Public Const DOUBLE_CLICK_DROIT = &H206
    Public Const BOUTON_DROIT_POUSSE = &H204
    Public Const BOUTON_DROIT_LEVE = &H205
    Public Const PM_REMOVE = &H1
    Public Const PM_NOYIELD = &H2
    Public Const PM_NOREMOVE = &H0

    ''' <summary>
    ''' Calls the ANSI entry point, so szTip is marshalled as 64 single-byte characters.
    ''' </summary>
    Public Declare Function Shell_NotifyIcon Lib "shell32" Alias "Shell_NotifyIconA" (ByVal dwMessage As Int32, ByRef pnid As IconeTray) As Boolean

    

    ''' <summary>
    ''' Rounds to one decimal and turns the current culture's decimal comma into a dot, so the text
    ''' can go straight into SQL. For example, 21.46 becomes "21,5" under a French culture and is
    ''' returned as "21.5".
    ''' </summary>
    Function VN(ByVal Valeur_A_Valider As Double, Optional ByVal nb_dec As Int16 = 1) As String
        ' Renvoi une string
        Return CStr(Math.Round(Valeur_A_Valider, 1)).Replace(",", ".")
    End Function

    ''' <summary>
    ''' Closes the connection only when it is not already closed. It returns False only when Close
    ''' or the collection throws.
    ''' </summary>
    Function D_DéConnexion_db() As Boolean
        ' Se déconnecte de la bdd
        Try
            ' si déjà connécté on se déconnecte pour éviter la limite des 100 connections max MySql 
            If Not db_D.State = ConnectionState.Closed Then db_D.Close()
            GC.Collect()
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns True at once if the shared connection is already open. Otherwise it builds a new
    ''' connection, leaving out PWD when I_pw is empty. It waits 2 s and then tries to open, waiting
    ''' 3 s after each attempt. After 60 failures (about 180 s of waiting) it logs, shows a message,
    ''' clears db_D and returns False.
    ''' </summary>
    Function D_Connexion_db() As Boolean
        ' Se connecte à la bdd
        Dim ex As Exception = Nothing
        Dim nb As Integer = 0


        ' db_D can be Nothing after an earlier failure. Reading State then throws, the error is
        ' swallowed here, and a new connection is built below.
        Try
            ' si déjà connécté on retourne de suite que c'est OK
            If db_D.State = ConnectionState.Open Then Return True
        Catch
        End Try
        db_D = New System.Data.Odbc.OdbcConnection
        If I_pw = "" Then
            db_D.ConnectionString = "Driver={" & I_drv & _
                            "}; Server=" & I_host & _
                            ";Port=" & I_port & _
                            ";Database=" & D_db & _
                            ";Uid=" & I_user & _
                            ";option=3;"
        Else
            db_D.ConnectionString = "Driver={" & I_drv & _
                            "}; Server=" & I_host & _
                            ";Port=" & I_port & _
                            ";Database=" & D_db & _
                            ";Uid=" & I_user & _
                            ";PWD=" & I_pw & _
                            ";option=3;"
        End If
        Sleep(2000)
        Try
Recom:      Try
                db_D.Open()
                nb += 1
                Sleep(3000)
            Catch ex
                ' nb counts failed attempts. The 60th failure ends the retries.
                nb += 1
                If nb = 60 Then
                    ' The password is masked before it is written to the log and shown.
                    Dim chaine_masquee As String = db_D.ConnectionString.Replace(";PWD=" & I_pw & ";", ";PWD=****;")
                    Log(Now.ToString & "Connection KO, paramètres invalides" & vbCr & chaine_masquee & vbCr & ex.ToString)
                    MsgBox("Connection KO, après 3 minutes" & vbCr & chaine_masquee & vbCr & ex.ToString, MsgBoxStyle.Information, "OK")
                    db_D = Nothing
                    Return False
                End If
                Sleep(3000)
            End Try

            If db_D.State = ConnectionState.Open Then
                Return True
            Else
                ' The connection is still not open, so the code jumps back and retries without
                ' building the connection string again.
                GoTo Recom
            End If
        Catch
            ' An exception raised outside the inner retry block lands here, and the function
            ' returns True. For this reason, Table_exists checks db_D itself after calling this
            ' function.
            GoTo Sortie
        End Try

Sortie:
        Return True

    End Function

    ''' <summary>
    ''' Opens the log in append mode with the fixed file number 2 and closes it after each line, so
    ''' every call reopens the file. Write errors are ignored, and the result is always True.
    ''' </summary>
    Function Log(ByVal Ligne As String) As Boolean
        ' Tracage log
        ' Sauvegarde dans Mes Documents\MINIMAXI_BIS.LOG
        Try
            FileOpen(2, NOAA_MIN_MAX_LOG, OpenMode.Append, OpenAccess.Write)
            PrintLine(2, Ligne)
            FileClose(2)
        Catch ex As Exception
            Return True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Laid out for Shell_NotifyIcon: window handle, icon id, flags that say which fields are set,
    ''' the callback message, the icon handle and a 64-character tooltip.
    ''' </summary>
    Public Structure IconeTray
        ' Structure d'une icone dans le systray
        Public cbSize As Int32
        Public hWnd As Int32
        Public uID As Int32
        Public uFlags As Int32
        Public uCallbackMessage As Int32
        Public hIcon As Int32
        <VBFixedString(64), System.Runtime.InteropServices.MarshalAs( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=64)> Public szTip() As Char
    End Structure

    ''' <summary>
    ''' The log file and the .DB path both sit in the user's Documents folder.
    ''' </summary>
    Public NOAA_MIN_MAX_REPERT As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Public NOAA_MIN_MAX_LOG As String = NOAA_MIN_MAX_REPERT & "\MINIMAXI_BIS.LOG"
    Public NOAA_MIN_MAX_DB As String = NOAA_MIN_MAX_REPERT & "\MINIMAXI_BIS.DB"

    ''' <summary>
    ''' Gets the UTF-8 bytes of the string and turns each byte into one character with Chr. A
    ''' non-ASCII character such as "é" (two bytes) therefore becomes two characters, while ASCII
    ''' text comes back unchanged.
    ''' </summary>
    Function Encode(ByVal strString As String) As String
        'Conversion de la chaine aprés avoir modifié les caractères accentués
        Dim bytOctets() As Byte
        Dim strToReturn As String = Nothing
        bytOctets = Encoding.UTF8.GetBytes(strString)

        For I As Integer = 0 To UBound(bytOctets)
            strToReturn = strToReturn & Chr(bytOctets(I))
        Next
        Return strToReturn
    End Function

    Declare Function PeekMessage Lib "user32" Alias "PeekMessageA" (ByRef lpMsg As Msg, ByVal hWnd As Integer, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Integer

    Declare Function TranslateMessage Lib "user32" (ByRef lpMsg As Msg) As Integer

    Declare Function DispatchMessage Lib "user32" Alias "DispatchMessageA" (ByRef lpMsg As Msg) As Integer

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds. D_Connexion_db uses it to
    ''' wait between attempts.
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    'Déclarations

    Structure Msg
        Dim hWnd As Integer
        Dim MESSAGE As Integer
        Dim wParam As Integer
        Dim lParam As Integer
        Dim time As Integer
        Dim pt As POINTAPI
    End Structure


    Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure
    ''' <summary>
    ''' Converts the date to UTC and counts the seconds since midnight on 1970-01-01. A date before
    ''' 1970 gives a negative difference, which cannot convert to ULong; the exception is caught and
    ''' 0 is returned.
    ''' </summary>
    Function TimeToUnix(ByVal dteDate As Date) As ULong
        ' retourne un tstamp unix pour datetimeTZ sans heure d'été
        ' Conversion de dteDate en UTC()
        dteDate = dteDate.ToUniversalTime
        ' On enlève l'heure d'été
        If dteDate.IsDaylightSavingTime Then dteDate = DateAdd(DateInterval.Hour, -1, dteDate)
        Try
            Return DateDiff(DateInterval.Second, #1/1/1970#, dteDate)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Treats midnight of the given day as Western European local time and returns the matching UTC
    ''' moment as yyyyMMddHHmm. Midnight becomes 2300 of the previous day in winter and 2200 in
    ''' summer. An invalid day throws and is not caught here.
    ''' </summary>
    Function DatTZ2DatUTC(ByVal Annee As Integer, ByVal Mois As Integer, ByVal jour As Integer) As String
        ' Retourne YYYYMMDDHHNN  UTC à partir de YYYYMMDD heure légale
        Dim date_dep As Date = New DateTime(Annee, Mois, jour, 0, 0, 0)
        Dim dep_zone As TimeZoneInfo = System.TimeZoneInfo.FindSystemTimeZoneById("W. Europe Standard Time")
        Return TimeZoneInfo.ConvertTimeToUtc(date_dep, dep_zone).ToString("yyyyMMddHHmm")

    End Function
    Public last_tstamp_jour As String

    Public last_amj_jour As String
    Public date_annee As String
    Public date_mois As String
End Module
