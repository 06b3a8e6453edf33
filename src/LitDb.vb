''' <summary>
''' Rebuilds the per-day minimum and maximum table minimaxibis from the raw readings table data, for
''' the temperature and moisture of four soil probes. Litdb finds where the previous run stopped:
''' the highest tstamp already in minimaxibis, or 0. It deletes minimaxibis rows from that point,
''' then runs one grouped query giving each later day's extremes. For each day row it fills a new
''' DataRecord_Jour entry, calls the eight H_minmax subs to find when each extreme occurred, and
''' hands the record to Insert_MiniMaxi. The subs share the module-level index Iz, the field
''' recdatetz and the shared cmd and Reader, so they only make sense while Litdb's loop has Iz on
''' the current record.
''' </summary>
Module litDB
  ''' <summary>
  ''' Scratch holder for the local-time stamp of the last matched reading; each H_minmax sub
  ''' overwrites it before copying it into the record, so its value between calls means nothing.
  ''' </summary>
  Dim recdatetz As String

  ''' <summary>
  ''' Returns False only when the second connection check fails; otherwise True, even if some days
  ''' failed and were only logged. Along the way it rewrites minimaxibis from oldtstamp onward,
  ''' refreshes the Last_TS label and replaces DataRecord_Jour.
  ''' </summary>
  Public Function Litdb() As Boolean
    Dim select_String As String

    D_Connexion_db()
    select_String = ""
    Try
      'recup du dernier timestamp
      Dim sr As String = "select max(tstamp) as tstamp  from minimaxibis "
      cmd = New Odbc.OdbcCommand(sr, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      ' When the read or the assignment fails (no table, no row, or a NULL max on an empty table
      ' that oldtstamp cannot take), the Catch sets oldtstamp to 0 and every reading in data is
      ' reprocessed.
      oldtstamp = Reader("tstamp")
      Reader.Close()
    Catch ex As Exception
      oldtstamp = 0
    End Try

    Try
      'recup derniere date de la table
      Dim sr As String = "select max(recdatetz) as tz  from data "
      cmd = New Odbc.OdbcCommand(sr, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      ' CULng throws on a NULL max from an empty data table, and the empty Catch then leaves the
      ' label unchanged. DoEvents lets the form repaint the new value before the long loop starts.
      formexe.Last_TS.Text = CULng(Reader(0)).ToString()
      Reader.Close()
      Application.DoEvents()
    Catch ex As Exception
    End Try

    Try
      'on efface tout a partir du dernier backup ou du debut de la tables
      Dim sr As String = "delete from minimaxibis where tstamp>=" & oldtstamp & ";"
      sr = Encode(sr)
      cmd = New Odbc.OdbcCommand(sr, db_D)
      cmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try
    Try
      ' Clears the session's sql_mode before the grouped select and the inserts that follow; a
      ' failure here is ignored and processing continues.
      Dim sr As String = "SET sql_mode = '' ;"
      sr = Encode(sr)
      cmd = New Odbc.OdbcCommand(sr, db_D)
      cmd.ExecuteNonQuery()
    Catch ex As Exception
    End Try
    ' Resets the array to a single empty slot; if the query returns no rows it stays that way and
    ' Iz stays -1.
    ReDim DataRecord_Jour(0)
      ' group by 2 groups on the second select column, amj, so one row comes back per day, with
      ' min(tstamp) as the day's first reading and a max/min pair per probe value; only readings
      ' at or after oldtstamp count.
      select_String = "select min(tstamp) as tstamp,amj,  max(soil1temperature) as Max_T1, min(soil1temperature) as Min_T1, max(soil1moisture) as Max_H1, min(soil1moisture) as Min_H1,  max(soil2temperature) as Max_T2, min(soil2temperature) as Min_T2, max(soil2moisture) as Max_H2, min(soil2moisture) as Min_H2,  max(soil3temperature) as Max_T3, min(soil3temperature) as Min_T3, max(soil3moisture) as Max_H3, min(soil3moisture) as Min_H3,  max(soil4temperature) as Max_T4, min(soil4temperature) as Min_T4, max(soil4moisture) as Max_H4, min(soil4moisture) as Min_H4 from data where tstamp >= " & oldtstamp & " group by 2;"
      If D_Connexion_db() = False Then Return False

      ' Starts at -1 so the first Read makes it 0; the H_minmax subs reach the current record
      ' through this shared Iz, not through a parameter.
      Iz = -1
      cmd = New Odbc.OdbcCommand(select_String, db_D)
      ' This ExecuteReader is outside any Try, so a failing aggregate query propagates to Litdb's
      ' caller instead of being logged.
      Dim MyReader As Odbc.OdbcDataReader = cmd.ExecuteReader()

      Try
        While MyReader.Read()
          Iz += 1
          ' Grows the array by one slot per day; Preserve keeps the earlier records by copying
          ' them on each resize.
          ReDim Preserve DataRecord_Jour(Iz)
          DataRecord_Jour(Iz) = New _Datarecord_Jour
          Try
            With DataRecord_Jour(Iz)
              .AMJ = MyReader("amj").ToString()
              ' amj is read as yyyymmdd: characters 0-3 are the year, 4-5 the month, 6-7 the day;
              ' a value shorter than 8 characters throws and the row goes to the log.
              annee = .AMJ.Substring(0, 4)
              mois = .AMJ.Substring(4, 2)
              jour = .AMJ.Substring(6, 2)
              ' Appending four zeros gives a 12-character yyyymmddHHmm stamp at 00:00, the same
              ' layout the lookup subs slice for the time.
              .recdateTZ = .AMJ & "0000"
              .recdateUTC = DatTZ2DatUTC(annee, mois, jour)
              .Tstamp = MyReader("tstamp")
              .gMax_T1.valeur = MyReader("Max_T1") 'maxima
              .gMin_T1.valeur = MyReader("Min_T1") 'minima
              .gMax_H1.valeur = MyReader("Max_H1")  'maxima
              .gMin_H1.valeur = MyReader("Min_H1") 'minima

              .gMax_T2.valeur = MyReader("Max_T2") 'maxima
              .gMin_T2.valeur = MyReader("Min_T2") 'minima
              .gMax_H2.valeur = MyReader("Max_H2")  'maxima
              .gMin_H2.valeur = MyReader("Min_H2") 'minima

              .gMax_T3.valeur = MyReader("Max_T3") 'maxima
              .gMin_T3.valeur = MyReader("Min_T3") 'minima
              .gMax_H3.valeur = MyReader("Max_H3")  'maxima
              .gMin_H3.valeur = MyReader("Min_H3") 'minima

              .gMax_T4.valeur = MyReader("Max_T4") 'maxima
              .gMin_T4.valeur = MyReader("Min_T4") 'minima
              .gMax_H4.valeur = MyReader("Max_H4")  'maxima
              .gMin_H4.valeur = MyReader("Min_H4") 'minima

              ' The eight lookups must run after the max and min values are set, because each
              ' builds its WHERE clause from DataRecord_Jour(Iz).
              H_minmax_T1(.AMJ)
              H_minmax_T2(.AMJ)
              H_minmax_T3(.AMJ)
              H_minmax_T4(.AMJ)

              H_minmax_H1(.AMJ)
              H_minmax_H2(.AMJ)
              H_minmax_H3(.AMJ)
              H_minmax_H4(.AMJ)

              ' Called last so the stored record already carries the times and tstamps found by
              ' the lookups.
              Insert_MiniMaxi(DataRecord_Jour(Iz)) 'ajoute le pointeur éventuel
              ' Forces a full garbage collection once per day row.
              GC.Collect()
            End With
          Catch ex As Exception
            ' A failure on one day is logged and the loop moves on; the slot keeps its partly
            ' filled record, and Insert_MiniMaxi is skipped for that day if the failure came
            ' before it.
            Log(Now.ToString & "Récup des champs data " & vbCr & ex.ToString)
          End Try
          ' Keeps the form responsive by pumping messages once per day row.
          Application.DoEvents()
        End While
      Catch ex As Exception
        ' Reached only when Read itself throws; the log holds the full query, and days already
        ' processed stay inserted.
        Log(Now.ToString & "Lecture data " & vbCr & select_String & vbCr & ex.ToString)
      End Try
    MyReader.Close()
    Return True
  End Function
  ''' <summary>
  ''' Finds the first reading of the day whose probe-1 moisture equals the day's max, then the one
  ''' equal to the min. It stores each match's recdatetz, HH:mm time and tstamp into
  ''' DataRecord_Jour(Iz). The value is compared as the quoted text VN returns with second argument
  ''' 0, so a match depends on that text equalling the stored value.
  ''' </summary>
  Private Sub H_minmax_H1(amj As String)
      Dim SQ = "select recdatetz, tstamp from data a where amj ='" & amj & "' and soil1moisture = '" & VN(DataRecord_Jour(Iz).gMax_H1.valeur, 0) & "' limit 1 ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Try
        Reader = cmd.ExecuteReader()
        Reader.Read()
        ' If no row matches, Read returns False and Reader(0) throws; the Catch then runs, leaving
        ' both max and min fields unset, because the min lookup sits in the same Try.
        recdatetz = Reader(0).ToString()
        DataRecord_Jour(Iz).gMax_H1.recdatetz = recdatetz
        ' Characters 8-9 and 10-11 of a yyyymmddHHmm stamp are hour and minute: a stamp ending in
        ' 1435 gives 14:35. A stamp shorter than 12 characters throws.
        DataRecord_Jour(Iz).gMax_H1.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
        DataRecord_Jour(Iz).gMax_H1.Tstamp = Reader(1)
        Reader.Close()


        SQ = "select recdatetz,tstamp from data b where amj ='" & amj & "' and soil1moisture = '" & VN(DataRecord_Jour(Iz).gMin_H1.valeur, 0) & "'  limit 1 ;"
        SQ = Encode(SQ)
        cmd = New Odbc.OdbcCommand(SQ, db_D)
        Reader = cmd.ExecuteReader()
        Reader.Read()
        recdatetz = Reader(0).ToString()
        DataRecord_Jour(Iz).gMin_H1.recdatetz = recdatetz
        DataRecord_Jour(Iz).gMin_H1.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
        DataRecord_Jour(Iz).gMin_H1.Tstamp = Reader(1)
        Reader.Close()


      Catch ex As Exception
        ' Closing here releases a reader left open when the failure came after ExecuteReader, so
        ' the next sub can run its command on the shared connection.
        Reader.Close()
      End Try
  End Sub
  ''' <summary>
  ''' Same two lookups as H_minmax_H1, run against soil2moisture and filling gMax_H2 and gMin_H2.
  ''' </summary>
  Private Sub H_minmax_H2(amj As String)
      Dim SQ = "select recdatetz,tstamp from data a where amj ='" & amj & "' and soil2moisture = '" & VN(DataRecord_Jour(Iz).gMax_H2.valeur, 0) & "' limit 1 ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Try
        Reader = cmd.ExecuteReader()
        Reader.Read()
        recdatetz = Reader(0).ToString()
        DataRecord_Jour(Iz).gMax_H2.recdatetz = recdatetz
        DataRecord_Jour(Iz).gMax_H2.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
        DataRecord_Jour(Iz).gMax_H2.Tstamp = Reader(1)
        Reader.Close()


        SQ = "select recdatetz,tstamp from data b where amj ='" & amj & "' and  soil2moisture = '" & VN(DataRecord_Jour(Iz).gMin_H2.valeur, 0) & "'  limit 1 ;"
        SQ = Encode(SQ)
        cmd = New Odbc.OdbcCommand(SQ, db_D)
        Reader = cmd.ExecuteReader()
        Reader.Read()
        recdatetz = Reader(0).ToString()
        DataRecord_Jour(Iz).gMin_H2.recdatetz = recdatetz
        DataRecord_Jour(Iz).gMin_H2.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
        DataRecord_Jour(Iz).gMin_H2.Tstamp = Reader(1)
        Reader.Close()

      Catch ex As Exception
        Reader.Close()
      End Try
  End Sub
  ''' <summary>
  ''' Same two lookups as H_minmax_H1, run against soil3moisture and filling gMax_H3 and gMin_H3.
  ''' </summary>
  Private Sub H_minmax_H3(amj As String)
      Dim SQ = "select recdatetz, tstamp from data a where amj ='" & amj & "' and soil3moisture = '" & VN(DataRecord_Jour(Iz).gMax_H3.valeur, 0) & "' limit 1 ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Try
        Reader = cmd.ExecuteReader()
        Reader.Read()
        recdatetz = Reader(0).ToString()
        DataRecord_Jour(Iz).gMax_H3.recdatetz = recdatetz
        DataRecord_Jour(Iz).gMax_H3.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
        DataRecord_Jour(Iz).gMax_H3.Tstamp = Reader(1)
        Reader.Close()


        SQ = "select recdatetz,tstamp from data b where amj ='" & amj & "' and  soil3moisture = '" & VN(DataRecord_Jour(Iz).gMin_H3.valeur, 0) & "'  limit 1 ;"
        SQ = Encode(SQ)
        cmd = New Odbc.OdbcCommand(SQ, db_D)
        Reader = cmd.ExecuteReader()
        Reader.Read()
        recdatetz = Reader(0).ToString()
        DataRecord_Jour(Iz).gMin_H3.recdatetz = recdatetz
        DataRecord_Jour(Iz).gMin_H3.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
        DataRecord_Jour(Iz).gMin_H3.Tstamp = Reader(1)
        Reader.Close()

      Catch ex As Exception
        Reader.Close()
      End Try
  End Sub
  ''' <summary>
  ''' Same lookup as H_minmax_H1, for probe 4 moisture.
  ''' </summary>
  Private Sub H_minmax_H4(amj As String)
      ' Matches soil4moisture using VN with second argument 0, like the other moisture subs.
      Dim SQ = "select recdatetz,tstamp from data a where amj ='" & amj & "' and soil4moisture = '" & VN(DataRecord_Jour(Iz).gMax_H4.valeur, 0) & "' limit 1 ;"
    SQ = Encode(SQ)
    cmd = New Odbc.OdbcCommand(SQ, db_D)
    Try
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMax_H4.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMax_H4.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMax_H4.Tstamp = Reader(1)
      Reader.Close()

      ' The min lookup runs only if the max lookup completed without throwing.
      SQ = "select recdatetz, tstamp from data b where amj ='" & amj & "' and  soil4moisture= '" & VN(DataRecord_Jour(Iz).gMin_H4.valeur, 0) & "'  limit 1 ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMin_H4.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMin_H4.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMin_H4.Tstamp = Reader(1)
      Reader.Close()

    Catch ex As Exception
      Reader.Close()
    End Try
  End Sub
  ''' <summary>
  ''' Same max-then-min lookup as the moisture subs, but on soil1temperature, with VN called with
  ''' second argument 1 instead of 0 to build the compared text.
  ''' </summary>
  Private Sub H_minmax_T1(amj As String)
    Dim SQ = "select recdatetz, tstamp from data a where amj ='" & amj & "' and soil1temperature = '" & VN(DataRecord_Jour(Iz).gMax_T1.valeur, 1) & "' limit 1 ;"
    SQ = Encode(SQ)
    cmd = New Odbc.OdbcCommand(SQ, db_D)
    Try
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMax_T1.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMax_T1.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMax_T1.Tstamp = Reader(1)
      Reader.Close()

      SQ = "select recdatetz, tstamp from data b where amj ='" & amj & "' and soil1temperature = '" & VN(DataRecord_Jour(Iz).gMin_T1.valeur, 1) & "' limit 1  ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMin_T1.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMin_T1.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMin_T1.Tstamp = Reader(1)
      Reader.Close()

    Catch ex As Exception
      Reader.Close()
    End Try
  End Sub
  ''' <summary>
  ''' Temperature lookup for probe 2, filling gMax_T2 and gMin_T2 the same way as H_minmax_T1.
  ''' </summary>
  Private Sub H_minmax_T2(amj As String)
    Dim SQ = "select recdatetz, tstamp from data a where amj ='" & amj & "' and soil2temperature = '" & VN(DataRecord_Jour(Iz).gMax_T2.valeur, 1) & "' limit 1 ;"
    SQ = Encode(SQ)
    cmd = New Odbc.OdbcCommand(SQ, db_D)
    Try
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMax_T2.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMax_T2.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMax_T2.Tstamp = Reader(1)
      Reader.Close()

      SQ = "select recdatetz, tstamp from data b where amj ='" & amj & "' and soil2temperature = '" & VN(DataRecord_Jour(Iz).gMin_T2.valeur, 1) & "' limit 1  ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMin_T2.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMin_T2.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMin_T2.Tstamp = Reader(1)
      Reader.Close()

    Catch ex As Exception
      Reader.Close()
    End Try
  End Sub
  ''' <summary>
  ''' Temperature lookup for probe 3, filling gMax_T3 and gMin_T3 the same way as H_minmax_T1.
  ''' </summary>
  Private Sub H_minmax_T3(amj As String)
    Dim SQ = "select recdatetz, tstamp from data a where amj ='" & amj & "' and soil3temperature = '" & VN(DataRecord_Jour(Iz).gMax_T3.valeur, 1) & "' limit 1 ;"
    SQ = Encode(SQ)
    cmd = New Odbc.OdbcCommand(SQ, db_D)
    Try
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMax_T3.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMax_T3.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMax_T3.Tstamp = Reader(1)
      Reader.Close()

      SQ = "select recdatetz, tstamp from data b where amj ='" & amj & "' and soil3temperature = '" & VN(DataRecord_Jour(Iz).gMin_T3.valeur, 1) & "' limit 1  ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMin_T3.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMin_T3.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMin_T3.Tstamp = Reader(1)
      Reader.Close()

    Catch ex As Exception
      Reader.Close()
    End Try
  End Sub
  ''' <summary>
  ''' Temperature lookup for probe 4, filling gMax_T4 and gMin_T4; Litdb calls it last among the
  ''' temperature subs.
  ''' </summary>
  Private Sub H_minmax_T4(amj As String)
    Dim SQ = "select recdatetz, tstamp from data a where amj ='" & amj & "' and soil4temperature = '" & VN(DataRecord_Jour(Iz).gMax_T4.valeur, 1) & "' limit 1 ;"
    SQ = Encode(SQ)
    cmd = New Odbc.OdbcCommand(SQ, db_D)
    Try
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMax_T4.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMax_T4.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMax_T4.Tstamp = Reader(1)
      Reader.Close()

      SQ = "select recdatetz, tstamp from data b where amj ='" & amj & "' and soil4temperature = '" & VN(DataRecord_Jour(Iz).gMin_T4.valeur, 1) & "' limit 1  ;"
      SQ = Encode(SQ)
      cmd = New Odbc.OdbcCommand(SQ, db_D)
      Reader = cmd.ExecuteReader()
      Reader.Read()
      recdatetz = Reader(0).ToString()
      DataRecord_Jour(Iz).gMin_T4.recdatetz = recdatetz
      DataRecord_Jour(Iz).gMin_T4.Heure = recdatetz.Substring(8, 2) & ":" & recdatetz.Substring(10, 2)
      DataRecord_Jour(Iz).gMin_T4.Tstamp = Reader(1)
      Reader.Close()

    Catch ex As Exception
      ' As in every lookup sub, a failure leaves this probe's remaining fields unset and returns
      ' normally to Litdb's With block, which goes on to the next lookup.
      Reader.Close()
    End Try
  End Sub
End Module
