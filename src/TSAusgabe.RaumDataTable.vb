Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports TORTERIO.XMLStructure

Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Globalization

Partial Public Class TSAusgabe
    Inherits UserControl

#Region "DataTable Functions"

    ''' <summary>
    ''' Builds the room output table from the room list query. Markers in the query text are filled
    ''' from the form's options, and the occupant rows come back grouped by room. Each room is then
    ''' cut into one or more output rows of at most NamesPerRow names. The result replaces m_dtRaum,
    ''' sorted by SORTKEY, and is returned. After any error, lblDataInfo shows the message and
    ''' Nothing is returned, so callers must check for it.
    ''' </summary>
    Private Function FillRaumDataTable(ByVal NamesPerRow As Integer) As DataTable
        Dim RaumCounter As Integer
        Dim NamesInRow As Integer
        ' The control stays disabled while the query and the row building run; the success path
        ' and the Catch block both enable it again.
        Me.Enabled = False
        Try
            ' The connection is closed after the row loop, or in the Catch block if anything
            ' before that fails.
            m_datasource.OpenConnection()

            ' The template carries text markers such as @rkvids, @dversid and @WHEREABT, and each
            ' of them must be replaced below before the query can run.
            Dim SQL As String = GetSQLRaumListVers()

            ' Default key list: the combo text as one SQL string literal, with any embedded single
            ' quotes doubled.
            Dim ObjektIDs As String = "'" + cbObjekte.Text.Replace("'", "''") + "'"

            If cbObjekte.Text = "Alle Objekte" Then
                ' IIf evaluates all three arguments before choosing, so m_ObjIds(0) must exist and
                ' have at least six characters whichever option is checked. optObj takes the
                ' prepared object list and optGes the floor list; otherwise the first six
                ' characters of the first object key are used.
                ObjektIDs = IIf(optObj.Checked, m_ObjIdsSQLIn, IIf(optGes.Checked, m_FloorIdsSQLIn, m_ObjIds(0).Substring(0, 6)))
            ElseIf optGes.Checked Then
                ' Appends the last four characters of the first floor key inside the quotes. With
                ' a ten-character object text this yields the fourteen-character prefix that the
                ' optGes branch below compares with Left(RKV_ID,14).
                ObjektIDs = "'" + cbObjekte.Text.Replace("'", "''") + Strings.Right(m_FloorIds(0), 4) + "'"
            ElseIf optLieg.Checked Then
                ' Left unquoted because the optLieg branch of @rkvids below wraps the value in
                ' quotes itself; quoting it here as well would double them.
                ObjektIDs = m_ObjIds(0).Substring(0, 6)
            End If


            ' A selection overrides every other choice, and the keys prepared above are discarded.
            If optSel.Checked Then
                ObjektIDs = m_SelectedElementsSQLIn
            End If

            ' Each option restricts rooms by a different length of RKV_ID: the full key for a
            ' selection, six characters for optLieg, ten for optObj and fourteen for optGes. The
            ' checks run in this order, so optSel is tested first. String.Replace fills every
            ' @rkvids in the template, which appears in several subqueries.
            If optSel.Checked Then
                SQL = SQL.Replace("@rkvids", "(SELECT AREASEL.RKV_ID FROM T_ITEMS_AREA as AREASEL WHERE AREASEL.RKV_ID IN (" + ObjektIDs + "))")
            ElseIf optLieg.Checked Then
                SQL = SQL.Replace("@rkvids", "(SELECT AREASEL.RKV_ID FROM T_ITEMS_AREA as AREASEL WHERE Left(AREASEL.RKV_ID,6) IN ('" + ObjektIDs + "'))")
            ElseIf optObj.Checked Then
                SQL = SQL.Replace("@rkvids", "(SELECT AREASEL.RKV_ID FROM T_ITEMS_AREA as AREASEL WHERE Left(AREASEL.RKV_ID,10) IN (" + ObjektIDs + "))")
            ElseIf optGes.Checked Then
                SQL = SQL.Replace("@rkvids", "(SELECT AREASEL.RKV_ID FROM T_ITEMS_AREA as AREASEL WHERE Left(AREASEL.RKV_ID,14) IN (" + ObjektIDs + "))")
            ElseIf optSchema.Checked Then
                ' In schema mode the rooms are those assigned to the chosen cbObjekte value under
                ' TSMain.BerIDTuerschild, with no prefix match.
                SQL = SQL.Replace("@rkvids", "(SELECT RKV_ID FROM T_fm_belegflaeche where ber_id=" & TSMain.BerIDTuerschild & " and beleg_id=" & cbObjekte.SelectedValue & ")")
            End If

            If optSchema.Checked Then
                ' Schema mode applies no department restriction.
                SQL = SQL.Replace("@WHEREABT", "")

                Dim gvers As String = ""

                ' Collects the BER_ID 1 stock versions of every six-character prefix among the
                ' assigned rooms; these become the @gvers list used by the area assignment join.
                Dim str As String = "select distinct id,RKV_ID from T_FM_VERSION where BER_ID=1 and Bestand = 1 and RKV_ID in (select distinct left(rkv_id,6) as rkv6 from t_fm_belegflaeche where ber_id=" & TSMain.BerIDTuerschild & " and beleg_id=" & cbObjekte.SelectedValue & ")"

                Dim dt As DataTable = m_datasource.RunQuery(str)

                For Each dr As DataRow In dt.Rows
                    gvers &= dr("id") & ","
                Next
                ' For ids 12 and 15 the loop yields "12,15," and TrimEnd leaves "12,15" for the IN
                ' list.
                gvers = gvers.TrimEnd(",")

                SQL = SQL.Replace("@gvers", gvers)
            Else
                ' Berechtigung auf Abteilung
                If cbAbteilungen.Text = "Alle Abteilungen" OrElse cbAbteilungen.SelectedValue = -2 Then
                    ' Keine einschränkung
                    If m_SecPolicy.GroupLevel >= 700 Then ' raumverantwortlicher
                        ' Levels are tested from the highest down, since 700 also passes the 600
                        ' test. Level 700 and above sees only the user's departments, 600 to 699
                        ' also sees rooms without a department, and lower levels are not
                        ' restricted.
                        SQL = SQL.Replace("@WHEREABT", "AND (T_RAUM_P.ABT_ID IN (" & GetAbtsIDsByUser() & ")) ")
                    ElseIf m_SecPolicy.GroupLevel >= 600 Then
                        SQL = SQL.Replace("@WHEREABT", "AND (T_RAUM_P.ABT_ID IN (" & GetAbtsIDsByUser() & ") OR T_RAUM_P.ABT_ID IS NULL) ")
                    Else
                        SQL = SQL.Replace("@WHEREABT", "")
                    End If
                Else
                    ' A chosen department limits the rows to that single ABT_ID.
                    SQL = SQL.Replace("@WHEREABT", " AND (T_RAUM_P.ABT_ID=" & cbAbteilungen.SelectedValue & ") ")
                End If
                ' Outside schema mode, @gvers is filled with the single grouping version chosen in
                ' cbGVersion.
                SQL = SQL.Replace("@gvers", cbGVersion.SelectedValue)
            End If

            'versid hole
            Dim VersID As String = ""


            If optSchema.Checked Then
                ' Same pattern as @gvers, but with the BER_ID 2 versions of the ten-character
                ' prefixes; the list fills @dversid.
                Dim str As String = "select distinct id,RKV_ID from T_FM_VERSION where BER_ID=2 and Bestand = 1 and RKV_ID in (select distinct left(rkv_id,10) as rkv10 from t_fm_belegflaeche where ber_id=" & TSMain.BerIDTuerschild & " and beleg_id=" & cbObjekte.SelectedValue & ")"

                Dim dt As DataTable = m_datasource.RunQuery(str)

                For Each dr As DataRow In dt.Rows
                    VersID &= dr("id") & ","
                Next
                VersID = VersID.TrimEnd(",")

                SQL = SQL.Replace("@dversid", VersID)
            Else

                ' Builds a distinct list from the version column of every grid row. Inside the
                ' loop VersID always ends with a comma, so searching ",value," in "," & VersID
                ' matches whole entries only. With VersID "12," the value "2" is not found and the
                ' list becomes "12,2,", while a second "12" is skipped.
                For Each dr As DataGridViewRow In dgObjekte.Rows
                    If Not ("," & VersID).Contains("," & dr.Cells(colCBVers.Name).Value.ToString & ",") Then
                        VersID += dr.Cells(colCBVers.Name).Value.ToString & ","
                    End If
                Next
                ' VersID is used again after the row loop, as the version list for the change
                ' filter.
                VersID = VersID.TrimEnd(",")

                SQL = SQL.Replace("@dversid", VersID)
            End If

            '100307 flächennorm id einbauen
            SQL = SQL.Replace("@flnormID", cbNorm.SelectedValue)

            'Flächenversion für das Gebäude holen
            Dim strFLVers As String = "select * from t_fm_version where ber_id = 3 and bestand <>0 and rkv_id='" & If(m_ObjIds.Length > 0, m_ObjIds(0).Substring(0, 6), "") & "'"
            ' The area version is the BER_ID 3 stock version of the first object's six-character
            ' prefix; only the first row returned is used.
            Dim dtFLVers As DataTable = m_datasource.RunQuery(strFLVers)
            If dtFLVers.Rows.Count > 0 Then
                SQL = SQL.Replace("@flVersID", dtFLVers.Rows(0)("id"))
            Else
                ' With no area version found, -1 is put in, so @flVersID is always replaced.
                SQL = SQL.Replace("@flVersID", -1)
            End If


            Dim strExterneRaus As String = ""
            Dim strPerstype As String = ""
            Dim strExterneRaumP As String = ""
            ' When chkExterne is checked, PERSCNT ignores only rows with APFREI other than 0, and
            ' the person join accepts person types 10, 20 and 30. Otherwise PNRs starting with 9
            ' are also left out of the count, only type 10 is accepted, and @exraump requires a
            ' matching T_FMS_PERSON row.
            If chkExterne.Checked = True Then
                strExterneRaus = " WHEN T_FM_BELEGPERS.APFREI<>0 THEN NULL"
                strPerstype = "(t_fms_person.perstype = 10 or t_fms_person.perstype = 20 or t_fms_person.perstype = 30)"
            Else
                strExterneRaus = " WHEN T_FM_BELEGPERS.APFREI<>0  OR Left(T_FM_BELEGPERS.PNR,1)='9'  THEN NULL"
                strPerstype = "(t_fms_person.perstype = 10)"
                strExterneRaumP = " AND T_FMS_PERSON.PNR IS NOT NULL"
            End If

            ' @externe sits inside the CASE that counts PERSCNT, so both of its texts begin with
            ' WHEN. @perstype is a whole WHERE condition, and @exraump either begins with AND or
            ' is empty.
            SQL = SQL.Replace("@externe", strExterneRaus)
            SQL = SQL.Replace("@perstype", strPerstype)
            SQL = SQL.Replace("@exraump", strExterneRaumP)


            lblDataInfo.Text = "Abfragen der Daten..."
            ' DoEvents lets the label repaint before the query blocks the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Dim dt2 As DataTable = m_datasource.RunQuery(SQL)


            '28925 sortieren
            If (m_Doc.DatenSortierungsausdruck <> String.Empty) Then
                ' RKV_ID stays the first sort key so that each room's rows remain adjacent, which
                ' the row loop below depends on. The sort only takes effect when the view is
                ' copied to a table further down.
                dt2.DefaultView.Sort = "RKV_ID," + m_Doc.DatenSortierungsausdruck
            End If
            If m_Doc.DatenIdentAusdruck <> String.Empty Then
                ' The original column is renamed rather than removed, so the expression of the new
                ' computed IDENT column can still read the original values as IDENT_REPLACED.
                dt2.Columns("IDENT").ColumnName = "IDENT_REPLACED"
                dt2.Columns.Add("IDENT", GetType(System.String), m_Doc.DatenIdentAusdruck)
            End If


            ' Fehlermeldung 23.11.2015
            Dim oDict As New System.Collections.Specialized.StringDictionary
            ' Maps each department id to its long name. StringDictionary keys are text compared
            ' without case, and the first row for an id wins.
            Dim dtAbt As DataTable = m_datasource.RunQuery("SELECT T_FM_ABTEILUNG.ID,T_FM_ABTEILUNG.NAME_KURZ,T_FM_ABTEILUNG.NAME_LANG from T_FM_ABTEILUNG")
            For Each dr As DataRow In dtAbt.Rows
                If Not oDict.ContainsKey(dr("ID")) Then
                    oDict.Add(dr("ID"), dr("NAME_LANG"))
                End If
            Next
            dtAbt.Dispose()
            dtAbt = Nothing

            Dim oDict2 As New Dictionary(Of String, Integer)
            ' Counts, per direction, the distinct long names beginning with "Abteilung". A count
            ' of 1 later clears the department text, so only the direction is printed.
            Dim dt2_2 As DataTable = m_datasource.RunQuery("select direktion, count(distinct name_lang) as anzahl from t_fm_abteilung where name_lang like 'Abteilung%' group by direktion")
            For Each dr As DataRow In dt2_2.Rows
                oDict2.Add(dr("direktion").ToString, dr("anzahl"))
            Next
            dt2_2.Dispose()
            dt2_2 = Nothing


            'Tabelle 'T_FMS_PERSON_TITEL_TO_LIEGID' auslesen und prüfen ob werte ersetzt werden sollen
            'aus der tabelle übersetzungen feststellen und im datatable entsprechend ändern
            Dim dtConvertNamedTitle As DataTable = m_datasource.RunQuery("SELECT * FROM T_FMS_PERSON_TITEL_TO_LIEGID WHERE LiegId='" & m_LiegId & "'")
            If Not dtConvertNamedTitle Is Nothing Then
                If dtConvertNamedTitle.Rows.Count > 0 Then
                    For Each drName As DataRow In dtConvertNamedTitle.Rows
                        For Each drPerson As DataRow In dt2.Rows
                            ' The column to compare is named by the Unterscheidung field of the
                            ' mapping row. Values are compared trimmed and without case, and a
                            ' match is overwritten with NewValue. Each mapping row scans every
                            ' result row.
                            If drPerson(drName("Unterscheidung")).ToString.ToLower.Trim = drName("OldValue").ToString.ToLower.Trim Then
                                drPerson(drName("Unterscheidung")) = drName("NewValue").ToString
                            End If
                        Next
                    Next
                End If
            End If


            Dim AlterRKV_ID As String = String.Empty
            Dim NameCounter As Integer = 0
            ' The table is created only on the first call; later calls reuse it and only clear its
            ' rows.
            If m_dtRaum Is Nothing Then
                m_dtRaum = CreateRoomDataTable(NamesPerRow)
            End If

            m_dtRaum.Rows.Clear()
            ' Copies the sorted view into a new table, so row indices follow the custom sort.
            dt2 = dt2.DefaultView.ToTable

            Dim dtSort As New DataTable
            ' A copy of the same rows sorted by RKV_ID, surname and first name. Both tables sort
            ' by RKV_ID first, so each room occupies the same index range in both. Index RaumZeile
            ' + i in dtSort therefore points to a person of the same room, in name order.
            dtSort = dt2.Copy
            Dim dvSort As DataView = dtSort.DefaultView
            dvSort.Sort = "RKV_ID,FNAM,VNAM"
            dtSort = dvSort.ToTable

            ' Each room is handled in two steps. The first time a new RKV_ID is seen, the Else
            ' branch resets the counters and steps RaumZeile back one, so Next visits the same row
            ' again. After that, each pass builds one output row from NamesInRow consecutive rows
            ' and jumps past them. Visual Basic allows the For variable to be changed inside the
            ' body, and the change steers the loop.
            For RaumZeile As Integer = 0 To dt2.Rows.Count - 1
                Dim dr2 As DataRow = dt2.Rows(RaumZeile)

                If dr2("RKV_ID") = AlterRKV_ID Then
                    Dim iPersCount As Integer = CInt(dr2("PERSCNT"))
                    ' Names still to place for this room: PERSCNT minus the names already put on
                    ' earlier output rows, never below zero.
                    iPersCount -= NameCounter
                    If iPersCount < 0 Then
                        iPersCount = 0
                    End If

                    ' Spreads the names so the last row of a room does not hold a single name.
                    ' With a limit of 3 and 7 names left: 7 Mod 3 = 1 and 7 - 3 = 4 > 3, so this
                    ' row takes 3. Then 4 are left: 4 Mod 3 = 1 and 4 - 3 = 1, so the next row
                    ' takes 2. The last 2 fall to the Else branch, giving 3, 2, 2 instead of 3, 3,
                    ' 1. The division is not integer, so 4 / 3 passes the > 1 test while 3 / 3
                    ' does not.
                    If NamesPerRow = SerienDruckDokument.NamesPerRowEnum.Namen_3 AndAlso iPersCount / NamesPerRow > 1 Then
                        Select Case iPersCount Mod NamesPerRow
                            Case 0, 2
                                NamesInRow = NamesPerRow
                            Case 1
                                NamesInRow = If(iPersCount - NamesPerRow > NamesPerRow OrElse NamesPerRow = 2, NamesPerRow, NamesPerRow - 1)
                        End Select
                    Else

                        ' Otherwise a row takes as many names as remain, up to NamesPerRow. With
                        ' none left, NamesInRow is 0, which gives a row with room data but no
                        ' names.
                        If NamesPerRow < iPersCount Then
                            NamesInRow = NamesPerRow
                        Else
                            NamesInRow = iPersCount
                        End If
                    End If

                    Dim dr As DataRow = m_dtRaum.NewRow
                    dr.Item("RKV_ID") = dr2.Item("RKV_ID")
                    dr.Item("RKV_ELEMENT_UID") = dr2.Item("ITEM_UID").ToString
                    dr.Item("PERSCNT") = dr2.Item("PERSCNT")
                    dr.Item("RAUMNR") = dr2.Item("RAUMNR")
                    ' The first room description takes precedence over the usage text whenever it
                    ' is not empty.
                    dr.Item("NUTZUNG") = If(dr2.Item("RBEZL").ToString <> String.Empty, dr2.Item("RBEZL").ToString, dr2.Item("NUTZUNG").ToString)
                    dr.Item("TSNR") = dr2.Item("TUERSNR")
                    dr.Item("RBNR") = dr2.Item("RAUMBUCHNUMMER")
                    dr.Item("OBJBEZ") = dr2.Item("OBJBEZ")
                    dr.Item("RBEZL1") = dr2.Item("RBEZL")
                    dr.Item("RBEZL2") = dr2.Item("RBEZL2")
                    dr.Item("RBEZL3") = dr2.Item("RBEZL3")
                    dr.Item("RBEZL4") = dr2.Item("RBEZL4")
                    dr.Item("RBEZL5") = dr2.Item("RBEZL5")
                    ' An empty colour text gives an empty value instead of a call to
                    ' FromStringColor.
                    dr.Item("RAUM_COLOR") = If(dr2.Item("RCOLOR").ToString <> String.Empty, FromStringColor(dr2.Item("RCOLOR")), String.Empty)
                    dr.Item("RAUM_COLOR_NAME") = dr2.Item("RCOLOR_NAME")
                    dr.Item("KSTRAUM") = dr2.Item("KSTRAUM").ToString
                    ' Cost centre lists arrive '|'-terminated from the query. The _CRLF variants
                    ' turn each separator into a line feed, so a trailing line feed remains.
                    dr.Item("KSTRAUM_CRLF") = dr2.Item("KSTRAUM").ToString.Replace("|", vbLf)
                    dr.Item("KSTRAUM_BEREICH") = dr2.Item("KSTRAUM_BEREICH").ToString
                    dr.Item("KSTRAUM_BEREICH_CRLF") = dr2.Item("KSTRAUM_BEREICH").ToString.Replace("|", vbLf)
                    dr.Item("KSTBEREICH1") = dr2.Item("KSTBEREICH1").ToString
                    dr.Item("KSTBEREICH2") = dr2.Item("KSTBEREICH2").ToString
                    dr.Item("FLNUTZ_KAT_EB4") = dr2.Item("FLNUTZ_KAT_EB4").ToString
                    dr.Item("DBAbteilungLang") = dr2.Item("DBAbteilungLang").ToString
                    dr.Item("DBAbteilungKurz") = dr2.Item("DBAbteilungKurz").ToString
                    dr.Item("DBAbteilungName") = dr2.Item("DBAbteilungName").ToString
                    ' Every new row starts out selected.
                    dr.Item("AUSWAHL") = True

                    ' Splits a door number of at least three characters into three parts. "12345"
                    ' gives "1", "2" and "345", and "-12345" gives "-1", "2" and "345", so the
                    ' sign stays with the first digit. Mid counts from 1, so Mid(sTur, 4) starts
                    ' at the fourth character. Shorter numbers leave the three parts unset.
                    If Len(Trim(dr2.Item("TUERSNR") & "")) >= 3 Then 'tsnrT1T2T3
                        Dim sTur As String = Trim(dr2.Item("TUERSNR"))

                        If sTur.StartsWith("-") Then 'negatives vorzeichen
                            dr.Item("TSNR_T1") = sTur.Substring(0, 2)
                            dr.Item("TSNR_T2") = sTur.Substring(2, 1)
                            dr.Item("TSNR_T3") = Mid(sTur, 4)
                        Else
                            dr.Item("TSNR_T1") = sTur.Substring(0, 1)
                            dr.Item("TSNR_T2") = sTur.Substring(1, 1)
                            dr.Item("TSNR_T3") = Mid(sTur, 3)
                        End If
                    End If

                    ' SORTKEY drives the final ordering of the output table at the end of this
                    ' method.
                    dr.Item("SORTKEY") = GenerateSortKey(dr2.Item("TUERSNR") & "")

                    Dim abt As String
                    Dim dbabtid As String
                    ' With no names left for this row, the department comes from the room's area
                    ' assignment; otherwise it comes from the occupant rows.
                    If iPersCount = 0 Then
                        abt = dr2.Item("BELEG_ID").ToString
                        dbabtid = dr2.Item("gbabtid").ToString
                    Else
                        abt = dr2.Item("Abteilung").ToString
                        dbabtid = dr2.Item("dbabtid").ToString
                    End If

                    ' ABTEILUNG keeps the short text, while abt switches to the long name from
                    ' oDict for the line fields below. An unknown id leaves ABTEILUNG empty but
                    ' abt unchanged, so the line fields still show the short text.
                    If abt <> String.Empty AndAlso oDict.ContainsKey(dbabtid) Then
                        dr.Item("ABTEILUNG") = abt
                        abt = oDict(dbabtid) & ""

                    Else
                        dr.Item("ABTEILUNG") = ""

                    End If
                    If abt.Contains("<BR>") Then
                        ' IndexOf is zero-based and Mid is one-based. So "Finanz<BR>Controlling"
                        ' (IndexOf 6) gives Mid(abt, 1, 6) = "Finanz" and Mid(abt, 11) =
                        ' "Controlling", skipping the four marker characters.
                        dr.Item("ABTEILUNG_Z1") = Mid(abt, 1, abt.IndexOf("<BR>"))
                        dr.Item("ABTEILUNG_Z2") = Mid(abt, abt.IndexOf("<BR>") + 5)
                        dr.Item("ABTEILUNG_Z1_CONST") = Mid(abt, 1, abt.IndexOf("<BR>"))
                        dr.Item("ABTEILUNG_Z2_CONST") = Mid(abt, abt.IndexOf("<BR>") + 5)
                    Else
                        ' A one-line name goes to the second line and leaves the first line unset,
                        ' while the _CONST field keeps it on the first line.
                        dr.Item("ABTEILUNG_Z2") = abt
                        dr.Item("ABTEILUNG_Z1_CONST") = abt
                    End If

                    Dim direktion As String = dr2.Item("DIREKTION").ToString
                    If direktion <> String.Empty Then
                        ' The plain field shows the direction on one line, with each marker
                        ' replaced by a space.
                        dr.Item("DIREKTION") = dr2.Item("DIREKTION").ToString.Replace("<BR>", " ")
                        If direktion.Contains("<BR>") Then
                            dr.Item("DIREKTION_Z1") = Mid(direktion, 1, direktion.IndexOf("<BR>"))
                            dr.Item("DIREKTION_Z2") = Mid(direktion, direktion.IndexOf("<BR>") + 5)
                        Else
                            dr.Item("DIREKTION_Z1") = direktion
                        End If
                    End If

                    ' abt is cleared when its long name begins with "Abteilung" and the direction
                    ' has exactly one such department, so the combined lines show only the
                    ' direction.
                    If abt Like "Abteilung*" AndAlso direktion <> String.Empty AndAlso oDict2.ContainsKey(direktion) Then
                        If oDict2(direktion) = 1 Then abt = "" 'im falle abt = direktion nur DIREKTION 
                    End If

                    Dim bDirekt As Boolean = direktion.Contains("<BR>") '"<BR>" und " / " Werte checken  
                    Dim bAbt As Boolean = abt.Contains("<BR>")

                    Dim dabz1, dabz2, dabz3, trenner As String
                    dabz1 = "" : dabz2 = "" : dabz3 = "" : trenner = " / "

                    ' The " / " separator appears only when direction and department are both
                    ' present.
                    If direktion = String.Empty OrElse abt = String.Empty Then trenner = ""

                    If bDirekt = False And bAbt = False Then
                        'Ist ohne <BR>
                        dabz1 = direktion & trenner : dabz2 = abt

                    ElseIf bDirekt = True And bAbt = False Then
                        dabz1 = Mid(direktion, 1, direktion.IndexOf("<BR>"))
                        dabz2 = Microsoft.VisualBasic.Trim(Mid(direktion, direktion.IndexOf("<BR>") + 5)) & trenner
                        dabz3 = abt

                    ElseIf bDirekt = False And bAbt = True Then
                        dabz1 = direktion & trenner
                        dabz2 = Mid(abt, 1, abt.IndexOf("<BR>"))
                        dabz3 = Mid(abt, abt.IndexOf("<BR>") + 5)

                    ElseIf bDirekt = True And bAbt = True Then
                        dabz1 = Mid(direktion, 1, direktion.IndexOf("<BR>"))
                        dabz2 = Mid(direktion, direktion.IndexOf("<BR>") + 5) & trenner & Mid(abt, 1, abt.IndexOf("<BR>"))
                        dabz3 = Mid(abt, abt.IndexOf("<BR>") + 5)
                    End If
                    dr.Item("DIRAB_Z1") = dabz1
                    dr.Item("DIRAB_Z2") = dabz2
                    dr.Item("DIRAB_Z3") = dabz3

                    ' Usage texts beginning with "WC" get a fixed symbol image path.
                    If dr2.Item("NUTZUNG") Like "WC*" Then
                        dr.Item("SYMBOL") = "D:\\TEMP\\DRARALIO\\TSBILDER\\WC_DH.jpg"
                    End If

                    'Abteilung Uptead 080508
                    dr.Item("UABTEILUNG") = GroupUAbts(dt2, RaumZeile, NamesInRow)

                    ' GroupUAbts above and GroupSplitBemerkung here both read the same NamesInRow
                    ' rows starting at RaumZeile, so they describe exactly the people on this
                    ' output row. With NamesInRow 0 they read nothing.
                    GroupSplitBemerkung(dt2, RaumZeile, NamesInRow, dr)

                    dr.Item("BTTEXT") = If(dr2.Item("BTTEXT").ToString, "")


                    ' Layouts up to Namen_3 have their name fields filled by
                    ' DefaultNameFieldDeploy. The other layouts build the PERSONEN lists here, and
                    ' layouts other than Namen_Alle then also fill individual fields.
                    If NamesPerRow <= SerienDruckDokument.NamesPerRowEnum.Namen_3 Then
                        DefaultNameFieldDeploy(NamesInRow, dr, dr2, iPersCount, dt2, RaumZeile)
                    ElseIf NamesPerRow = SerienDruckDokument.NamesPerRowEnum.Namen_Alle Then
                        Dim ident As String = ""
                        Dim identcrlf As String = ""
                        Dim PersonenCrLfNachnameVorname As String = ""
                        For i As Integer = 0 To NamesInRow - 1
                            ' Spaces inside a name become the character ProtectedBlankCode, so a
                            ' name is not broken between its parts. The entries are joined by ", "
                            ' and, in the second list, by line breaks.
                            ident += dt2.Rows(RaumZeile + i).Item("IDENT").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & ", "
                            'multiline
                            identcrlf += dt2.Rows(RaumZeile + i).Item("IDENT").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & vbCrLf
                            ' Surname and first name come from dtSort at the same index, so this
                            ' list is in name order within the room even when the custom sort
                            ' orders IDENT differently.
                            PersonenCrLfNachnameVorname += dtSort.Rows(RaumZeile + i).Item("FNAM").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & " " & dtSort.Rows(RaumZeile + i).Item("VNAM").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & vbCrLf

                        Next
                        'multiline
                        ident = ident.TrimEnd(", ".ToCharArray)
                        ' TrimEnd removes every trailing CR and LF character, not only the last
                        ' separator.
                        identcrlf = identcrlf.TrimEnd(vbCrLf.ToCharArray)
                        PersonenCrLfNachnameVorname = PersonenCrLfNachnameVorname.TrimEnd(vbCrLf.ToCharArray)
                        dr.Item("PERSONEN") = ident
                        dr.Item("PERSONEN_CRLF") = identcrlf
                        dr.Item("PERSONEN_CRLF_NachnameVorname") = PersonenCrLfNachnameVorname

                    Else
                        Dim ident As String = ""
                        Dim identcrlf As String = ""
                        Dim PersonenCrLfNachnameVorname As String = ""
                        For i As Integer = 0 To NamesInRow - 1
                            ident += dt2.Rows(RaumZeile + i).Item("IDENT").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & ", "
                            'multiline
                            identcrlf += dt2.Rows(RaumZeile + i).Item("IDENT").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & vbCrLf
                            PersonenCrLfNachnameVorname += dtSort.Rows(RaumZeile + i).Item("FNAM").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & " " & dtSort.Rows(RaumZeile + i).Item("VNAM").ToString.Replace(" ", Chr(m_Doc.ProtectedBlankCode)) & vbCrLf

                        Next
                        'multiline
                        ident = ident.TrimEnd(", ".ToCharArray)
                        identcrlf = identcrlf.TrimEnd(vbCrLf.ToCharArray)
                        PersonenCrLfNachnameVorname = PersonenCrLfNachnameVorname.TrimEnd(vbCrLf.ToCharArray)
                        dr.Item("PERSONEN") = ident
                        dr.Item("PERSONEN_CRLF") = identcrlf
                        dr.Item("PERSONEN_CRLF_NachnameVorname") = PersonenCrLfNachnameVorname
                        ' NamesInRow is passed both as the name count and as the person count.
                        IndividualNameFieldDeploy(NamesInRow, dr, dr2, NamesInRow, dt2, RaumZeile)

                    End If

                    ' Makes the index below advance by at least one row, so a room without names
                    ' still moves on.
                    If NamesInRow = 0 Then NamesInRow = 1

                    dr.Item("KST1") = dr2.Item("KST1")
                    m_dtRaum.Rows.Add(dr)


                    ' Skips the rows just used, and Next adds the final step. With 2 names at
                    ' index r, the next pass starts at r + 2.
                    RaumZeile = RaumZeile + (NamesInRow - 1)

                    RaumCounter += 1
                    ' The running total feeds the remaining-name count of this room's next output
                    ' row.
                    NameCounter += NamesInRow
                Else
                    RaumCounter = 1
                    NameCounter = 0
                    ' Steps back one so that Next revisits this first row of the new room, which
                    ' then matches AlterRKV_ID.
                    RaumZeile = RaumZeile - 1
                End If
                AlterRKV_ID = dr2.Item("RKV_ID")
                lblDataInfo.Text = "Aufbereiten der Daten (Datensatz " & CStr(RaumZeile) & "/" & CStr(dt2.Rows.Count) & ") ..."
                System.Windows.Forms.Application.DoEvents()
            Next

            ' The connection is closed here, before filtering and sorting, which work only on the
            ' in-memory table.
            m_datasource.CloseConnection()


            '[38890:17.01.2018:Änderungen inkl. Bem.]
            '[38892:17.01.2018:Änderungen inkl. Bem.]

            If chkFilterChanges.Checked = True Then
                lblDataInfo.Text = "Filtern der Daten auf Änderungen..."

                ' Gets the RKV_IDs of rooms changed between the two filter dates for the versions
                ' in VersID. A result of Nothing leaves the table unfiltered.
                Dim changedRoomKeys As System.Collections.Generic.HashSet(Of String) = Dblayer.SelectChangedRooms(m_datasource, datFilterFrom.Value, datFilterTo.Value, VersID)
                If Not changedRoomKeys Is Nothing Then
                    ' Rows added and not yet accepted are in the Added state, and Delete removes
                    ' such rows from the collection at once. The loop therefore runs from the end,
                    ' which keeps the remaining indices valid.
                    For i As Integer = m_dtRaum.Rows.Count - 1 To 0 Step -1
                        Dim dr = m_dtRaum.Rows(i)
                        If Not changedRoomKeys.Contains(dr("RKV_ID").ToString) Then
                            dr.Delete()
                        End If
                    Next
                End If
            End If
            ' Marks the remaining rows as unchanged before they are copied.
            m_dtRaum.AcceptChanges()

            'SORTIERUNG
            Dim dtn As DataTable = CreateRoomDataTable(NamesPerRow)

            ' The view sorts by SORTKEY and lists only current rows; ImportRow copies each one
            ' into the fresh table in that order.
            Dim dv As New DataView(m_dtRaum, "", "SORTKEY", DataViewRowState.CurrentRows)
            For Each drv As DataRowView In dv
                dtn.ImportRow(drv.Row)
            Next

            ' The old table is disposed and replaced, so earlier references to m_dtRaum do not see
            ' the sorted result.
            m_dtRaum.Dispose()
            m_dtRaum = Nothing
            m_dtRaum = dtn

            ' Success message with a time stamp and the row count.
            lblDataInfo.Text = Format(Now(), "yyyy.MM.dd hh:mm:ss") & " - Daten erfolgreich abgefragt! (" & CStr(m_dtRaum.Rows.Count) & " Datensätzte.)"
            Me.Enabled = True
            Return m_dtRaum
        Catch ex As Exception
            ' Same cleanup as the success path: close the connection and enable the control, then
            ' signal the failure by returning Nothing.
            If m_datasource IsNot Nothing Then m_datasource.CloseConnection()
            lblDataInfo.Text = "Fehler beim Abfragen der Daten: " & ex.Message
            Me.Enabled = True
            Return Nothing
        End Try
    End Function

#End Region

End Class
