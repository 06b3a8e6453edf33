' Makes sure the minimaxibis table exists and writes one row per day record into it. Table_exists
' connects through the shared db_D, looks for the table in information_schema and, if it is
' absent, calls CreateTable_minimaxi to create it. Insert_MiniMaxi turns a _Datarecord_Jour into
' one INSERT IGNORE statement on the same connection and shows the day on the form. It does not
' connect by itself, so Table_exists (or D_Connexion_db) must run first.
Imports Microsoft.VisualBasic
Imports System
Module minimaxivb

    Function Table_exists(ByVal table As String) As Boolean
        ' Si la table n'existe pas, on la créée 
        Dim sqlQuery As String
        ' The return value is not used. The state check that follows covers both failure outcomes:
        ' a connection cleared to Nothing, and True returned without an open connection.
        D_Connexion_db()
        If db_D Is Nothing OrElse db_D.State = ConnectionState.Closed Then
            Return False
        End If

        Try
            sqlQuery = "SELECT TABLE_NAME FROM information_schema.TABLES WHERE  TABLE_NAME='minimaxibis' AND  TABLE_SCHEMA=?;"
            cmd = New Odbc.OdbcCommand(sqlQuery, db_D)
            ' ODBC binds ? placeholders by position, so the name "@schema" plays no part. A D_db
            ' of Nothing is sent as an empty string.
            cmd.Parameters.AddWithValue("@schema", If(D_db, ""))
            Reader = cmd.ExecuteReader
            Try
                ' When no row matches, Read returns False and reading the column throws. That
                ' exception is how an absent table is detected.
                Reader.Read()
                Dim table_E As String = Reader("table_name").ToString
                Reader.Close()
            Catch ex As Exception
                ' The reader is closed before the creation, whose result is returned.
                Reader.Close()
                ' The creation result becomes the result of the check, so False here means the
                ' table is still missing.
                Return CreateTable_minimaxi()
            End Try
        Catch ex As Exception
            ' Errors from the query itself, such as a lost connection, give False without any
            ' attempt to create the table.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds the table with 52 columns: tstamp as primary key, recdateTZ, recdateUTC and AMJ, then
    ''' 48 extreme columns. Those are 4 numbered pairs × (t, h) × (mini, maxi) × (value as real,
    ''' TStamp, recdateTZ as bigint).
    ''' </summary>
    Function CreateTable_minimaxi() As Boolean
        ' Création de la table minimaxibis
        Dim sqlQuery As String
        sqlQuery = "CREATE table  minimaxibis  ( tstamp bigint NOT NULL," &
        "recdateTZ bigint not null," &
"recdateUTC bigint not null, AMJ char(8) not null," &
" t_1_mini  real," &
"TStamp_t_1_mini  bigint," &
"recdateTZ_t_1_mini  bigint," &
"t_1_maxi  real," &
"TStamp_t_1_maxi  bigint," &
"recdateTZ_t_1_maxi  bigint," &
"" &
"h_1_mini  real," &
"TStamp_h_1_mini  bigint," &
"recdateTZ_h_1_mini  bigint," &
"h_1_maxi  real," &
"TStamp_h_1_maxi  bigint," &
"recdateTZ_h_1_maxi  bigint," &
"" &
"t_2_mini  real," &
"TStamp_t_2_mini  bigint," &
"recdateTZ_t_2_mini  bigint," &
"t_2_maxi  real," &
"TStamp_t_2_maxi  bigint," &
"recdateTZ_t_2_maxi  bigint," &
"" &
"" &
"h_2_mini  real," &
"TStamp_h_2_mini  bigint," &
"recdateTZ_h_2_mini  bigint," &
"h_2_maxi  real," &
"TStamp_h_2_maxi  bigint," &
"recdateTZ_h_2_maxi  bigint," &
"" &
"t_3_mini  real," &
"TStamp_t_3_mini  bigint," &
"recdateTZ_t_3_mini  bigint," &
"t_3_maxi  real," &
"TStamp_t_3_maxi  bigint," &
"recdateTZ_t_3_maxi  bigint," &
"" &
"h_3_mini  real," &
"TStamp_h_3_mini  bigint," &
"recdateTZ_h_3_mini  bigint," &
"h_3_maxi  real," &
"TStamp_h_3_maxi  bigint," &
"recdateTZ_h_3_maxi  bigint," &
"t_4_mini  real," &
"TStamp_t_4_mini  bigint," &
"recdateTZ_t_4_mini  bigint," &
"t_4_maxi  real," &
"TStamp_t_4_maxi  bigint," &
"recdateTZ_t_4_maxi  bigint," &
"" &
"h_4_mini  real," &
"TStamp_h_4_mini  bigint," &
"recdateTZ_h_4_mini  bigint," &
"h_4_maxi  real," &
"TStamp_h_4_maxi  bigint," &
"recdateTZ_h_4_maxi  bigint," &
"" &
 " CONSTRAINT minimaxi_pkey PRIMARY KEY (Tstamp))  ENGINE=Innodb DEFAULT CHARSET=latin1 "
        Try
            ' The statement is plain ASCII, so Encode leaves it unchanged.
            sqlQuery = Encode(sqlQuery)
            cmd = New Odbc.OdbcCommand(sqlQuery, db_D)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' The failure is shown to the user and logged, and False tells Table_exists that the
            ' table is still missing.
            MsgBox("La table minimaxibis  n'a pas pu être créée !!!" & vbCr & ex.ToString, MsgBoxStyle.Critical, "Erreur critique")
            Log(Now.ToString & "La table  minimaxibis  n'a pas pu être créée !!!" & vbCr & ex.ToString)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Inserts one day. INSERT IGNORE skips a row whose tstamp already exists instead of failing,
    ''' so the same day can be processed again without error. The 52 columns in the list must stay
    ''' in the same order as the values: for each numbered pair, t mini, t maxi, h mini, h maxi,
    ''' each as value, timestamp and local date. Values go through VN so that decimals use a dot.
    ''' Each recdatetz is inserted without quotes, so it must hold digits. The recdatetz column gets
    ''' AMJ followed by "0000", meaning midnight.
    ''' </summary>
    Function Insert_MiniMaxi(DR_j As _Datarecord_Jour) As Boolean
        Dim sqlQuery As String = ""
        Try
            sqlQuery = "INSERT ignore INTO minimaxibis  " & vbCrLf & "(" &
            "tstamp, " & vbCrLf &
            "recdatetz, " & vbCrLf &
            "recdateUTC, " & vbCrLf &
            "AMJ, " & vbCrLf &
            "t_1_mini, " & vbCrLf &
                            "TStamp_t_1_mini, " & vbCrLf &
                            "recdateTZ_t_1_mini, " & vbCrLf &
                            "t_1_maxi, " & vbCrLf &
                            "TStamp_t_1_maxi, " & vbCrLf &
                            "recdateTZ_t_1_maxi, " & vbCrLf &
                            "h_1_mini, " & vbCrLf &
                            "TStamp_h_1_mini, " & vbCrLf &
                            "recdateTZ_h_1_mini, " & vbCrLf &
                            "h_1_maxi, " & vbCrLf &
                            "TStamp_h_1_maxi, " & vbCrLf &
                            "recdateTZ_h_1_maxi," & vbCrLf &
                            "t_2_mini, " & vbCrLf &
                            "TStamp_t_2_mini, " & vbCrLf &
                            "recdateTZ_t_2_mini, " & vbCrLf &
                            "t_2_maxi, " & vbCrLf &
                            "TStamp_t_2_maxi, " & vbCrLf &
                            "recdateTZ_t_2_maxi, " & vbCrLf &
                            "h_2_mini, " & vbCrLf &
                            "TStamp_h_2_mini, " & vbCrLf &
                            "recdateTZ_h_2_mini, " & vbCrLf &
                            "h_2_maxi, " & vbCrLf &
                            "TStamp_h_2_maxi, " & vbCrLf &
                            "recdateTZ_h_2_maxi," & vbCrLf &
                            "t_3_mini, " & vbCrLf &
                            "TStamp_t_3_mini, " & vbCrLf &
                            "recdateTZ_t_3_mini, " & vbCrLf &
                            "t_3_maxi, " & vbCrLf &
                            "TStamp_t_3_maxi, " & vbCrLf &
                            "recdateTZ_t_3_maxi, " & vbCrLf &
                            "h_3_mini, " & vbCrLf &
                            "TStamp_h_3_mini, " & vbCrLf &
                            "recdateTZ_h_3_mini, " & vbCrLf &
                            "h_3_maxi, " & vbCrLf &
                            "TStamp_h_3_maxi, " & vbCrLf &
                            "recdateTZ_h_3_maxi," & "t_4_mini, " & vbCrLf &
                            "TStamp_t_4_mini, " & vbCrLf &
                            "recdateTZ_t_4_mini, " & vbCrLf &
                            "t_4_maxi, " & vbCrLf &
                            "TStamp_t_4_maxi, " & vbCrLf &
                            "recdateTZ_t_4_maxi, " & vbCrLf &
                            "h_4_mini, " & vbCrLf &
                            "TStamp_h_4_mini, " & vbCrLf &
                            "recdateTZ_h_4_mini, " & vbCrLf &
                            "h_4_maxi, " & vbCrLf &
                            "TStamp_h_4_maxi, " & vbCrLf &
                            "recdateTZ_h_4_maxi " & vbCrLf &
                            ")  " & vbCrLf &
                            " VALUES (" & DR_j.Tstamp & ",' " & DR_j.AMJ & "0000','" & DR_j.recdateUTC & "','" & DR_j.AMJ & "'," & VN(DR_j.gMin_T1.valeur) & "," & DR_j.gMin_T1.Tstamp & "," & DR_j.gMin_T1.recdatetz & "," &
                 VN(DR_j.gMax_T1.valeur) & "," & DR_j.gMax_T1.Tstamp & "," & DR_j.gMax_T1.recdatetz & "," &
                 VN(DR_j.gMin_H1.valeur) & "," & DR_j.gMin_H1.Tstamp & "," & DR_j.gMin_H1.recdatetz & "," &
                VN(DR_j.gMax_H1.valeur, 0) & "," & DR_j.gMax_H1.Tstamp & "," & DR_j.gMax_H1.recdatetz & "," &
                VN(DR_j.gMin_T2.valeur) & "," & DR_j.gMin_T2.Tstamp & "," & DR_j.gMin_T2.recdatetz & "," &
                VN(DR_j.gMax_T2.valeur) & "," & DR_j.gMax_T2.Tstamp & "," & DR_j.gMax_T2.recdatetz & "," &
                VN(DR_j.gMin_H2.valeur) & "," & DR_j.gMin_H2.Tstamp & "," & DR_j.gMin_H2.recdatetz & "," &
                VN(DR_j.gMax_H2.valeur, 0) & "," & DR_j.gMax_H2.Tstamp & "," & DR_j.gMax_H2.recdatetz & "," &
                VN(DR_j.gMin_T3.valeur) & "," & DR_j.gMin_T3.Tstamp & "," & DR_j.gMin_T3.recdatetz & "," &
                VN(DR_j.gMax_T3.valeur) & "," & DR_j.gMax_T3.Tstamp & "," & DR_j.gMax_T3.recdatetz & "," &
                VN(DR_j.gMin_H3.valeur) & "," & DR_j.gMin_H3.Tstamp & "," & DR_j.gMin_H3.recdatetz & "," &
                VN(DR_j.gMax_H3.valeur, 0) & "," & DR_j.gMax_H3.Tstamp & "," & DR_j.gMax_H3.recdatetz & "," & VN(DR_j.gMin_T4.valeur) & "," & DR_j.gMin_T4.Tstamp & "," & DR_j.gMin_T4.recdatetz & "," &
                VN(DR_j.gMax_T4.valeur) & "," & DR_j.gMax_T4.Tstamp & "," & DR_j.gMax_T4.recdatetz & "," &
                VN(DR_j.gMin_H4.valeur) & "," & DR_j.gMin_H4.Tstamp & "," & DR_j.gMin_H4.recdatetz & "," &
                VN(DR_j.gMax_H4.valeur, 0) & "," & DR_j.gMax_H4.Tstamp & "," & DR_j.gMax_H4.recdatetz & ");"

            ' Converts non-ASCII characters to their UTF-8 bytes, one character per byte, before
            ' the statement is sent over ODBC.
            sqlQuery = Encode(sqlQuery)
            cmd = New Odbc.OdbcCommand(sqlQuery, db_D)
            cmd.ExecuteNonQuery()
            ' Lets the form process pending messages so the label update below is drawn.
            Application.DoEvents()
            ' Shows yyyyMMdd as dd/MM/yyyy. AMJ needs at least 8 characters. If it is shorter, the
            ' exception is caught after the row has already been written, and the function returns
            ' False.
            formexe.Lastrec_noaa.Text = DR_j.AMJ.Substring(6, 2) & "/" & DR_j.AMJ.Substring(4, 2) & "/" & DR_j.AMJ.Substring(0, 4)
        Catch ex As Exception
            ' Any failure is logged, with the full query text, and the function returns False.
            Log("Erreur enregistrement minmax !!!" & vbCr & sqlQuery & vbCr & ex.ToString)
            Return False

        End Try
        Application.DoEvents()
        Return True
    End Function

End Module
