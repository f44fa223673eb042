' Copies person data from source rows into the numbered person columns (_1 to _3) of a room row,
' and loads the department, version and norm combo boxes from the database. It also builds sort
' keys, parses colour strings and handles the query, printer-setup and preview buttons.
' DefaultNameFieldDeploy and IndividualNameFieldDeploy share FillTitel and GetTITO.
' CorrectATITByLPA edits a source row in place, so it has to run before that row's titles are
' copied. Each combo loader opens and closes m_datasource itself, while m_dtRaum is rebuilt by
' RefreshRaumDataTable before a query or preview.
Imports TORTERIO.Tools
Imports System.Drawing
Imports System.Drawing.Printing
Imports FastColoredTextBoxNS
Imports TORTERIO.Tools.RTF
Partial Public Class TSAusgabe
    Inherits System.Windows.Forms.UserControl

#Region "Member"


#End Region

#Region "Private Subs"
    ''' <summary>
    ''' Writes up to three people into fixed slots of drRaum, with the layout chosen by tsnamecnt.
    ''' Rows are read from dtSrc starting at srcRowIndex. The method never moves srcRowIndex; only
    ''' tsnamecnt can change, in case 0.
    ''' </summary>
    Private Sub DefaultNameFieldDeploy(ByRef tsnamecnt As Integer, ByVal drRaum As DataRow, ByVal drSrc As DataRow, ByRef tPCnt As Integer, ByVal dtSrc As DataTable, ByRef srcRowIndex As Integer)
        ' Case 0 fills only the room-usage text, case 1 puts one person in slot 2, case 2 puts two
        ' people in slots 2 and 3, and case 3 puts three people in slots 1 to 3.
        Select Case tsnamecnt
            Case 0
                ' With the property set, a room whose usage is "büro" (any case) and which has no
                ' people (tPCnt = 0) gets an empty VNAME_2. Any other usage is shown as it is. IIf
                ' evaluates both branches, so drSrc must have a NUTZUNG column either way.
                If TORTERIO.PropertyService.Get(Of Boolean)("RKVView.SeriesPrint.RaumnutzungLeerBeiBuero", False) Then
                    drRaum.Item("VNAME_2") = IIf((drSrc.Item("NUTZUNG") & "").ToString.ToLower = "büro" And tPCnt = 0, "", drSrc.Item("NUTZUNG"))
                Else
                    drRaum.Item("VNAME_2") = drRaum.Item("NUTZUNG")
                End If
                ' Setting tsnamecnt to 1 is passed back to the caller through ByRef, so the caller
                ' sees this room as already handled in the case-0 style.
                drRaum.Item("PNAME_2") = drRaum.Item("NUTZUNG")

                tsnamecnt = 1
            Case 1
                ' This runs before FillTitel and FillTITO because it can clear ATITL and ATITK in
                ' drSrc, which removes them from the copied titles and the TITO text.
                CorrectATITByLPA(drSrc)
                FillTitel(drRaum, drSrc, 2)
                FillTITO(drSrc, drRaum, 2)
                ' Uses the same expression as GetTITU: AKGR2K, a space, then FTITL, with the outer
                ' spaces trimmed.
                drRaum.Item("TITU_2") = Trim(Trim(drSrc.Item("AKGR2K").ToString) & " " & drSrc.Item("FTITL"))
                drRaum.Item("VNAME_2") = Trim(drSrc.Item("VNAM") & "")
                drRaum.Item("FNAME_2") = Trim(drSrc.Item("FNAM") & "")
                drRaum.Item("PERSIMG_2") = drSrc.Item("PERSIMG")
                ' UABTEILUNG is written only in this case; the other cases leave it as it is.
                drRaum.Item("UABTEILUNG") = drSrc.Item("UABTEILUNG")
                drRaum.Item("ORGBEZ_2") = drSrc.Item("ORGBEZ")
                drRaum.Item("PNAME_2") = drSrc.Item("PNAME")
            Case 2
                ' Each of the two rows is corrected only if it exists. Row srcRowIndex itself is
                ' then read without a bounds check, so the caller must make sure it exists.
                If (srcRowIndex + 0) < dtSrc.Rows.Count Then
                    CorrectATITByLPA(dtSrc.Rows(srcRowIndex + 0))
                End If
                If (srcRowIndex + 1) < dtSrc.Rows.Count Then
                    CorrectATITByLPA(dtSrc.Rows(srcRowIndex + 1))
                End If
                ' The slot-2 titles come from drSrc, while TITO, TITU, the names and the image for
                ' slot 2 come from dtSrc.Rows(srcRowIndex).
                FillTitel(drRaum, drSrc, 2)
                FillTITO(dtSrc.Rows(srcRowIndex + 0), drRaum, 2)
                drRaum.Item("TITU_2") = Trim(Trim("" & dtSrc.Rows(srcRowIndex + 0).Item("AKGR2K")) & " " & dtSrc.Rows(srcRowIndex + 0).Item("FTITL"))
                drRaum.Item("VNAME_2") = Trim(dtSrc.Rows(srcRowIndex + 0).Item("VNAM") & "")
                drRaum.Item("FNAME_2") = Trim(dtSrc.Rows(srcRowIndex + 0).Item("FNAM") & "")
                drRaum.Item("PERSIMG_2") = dtSrc.Rows(srcRowIndex + 0).Item("PERSIMG")
                drRaum.Item("ORGBEZ_2") = dtSrc.Rows(srcRowIndex + 0).Item("ORGBEZ")
                ' The second person is written only when a row follows. With one remaining row,
                ' the slot-3 columns keep their earlier values.
                If (srcRowIndex + 1) < dtSrc.Rows.Count Then
                    FillTitel(drRaum, dtSrc.Rows(srcRowIndex + 1), 3)
                    FillTITO(dtSrc.Rows(srcRowIndex + 1), drRaum, 3)
                    drRaum.Item("TITU_3") = Trim(Trim("" & dtSrc.Rows(srcRowIndex + 1).Item("AKGR2K")) & " " & dtSrc.Rows(srcRowIndex + 1).Item("FTITL"))
                    drRaum.Item("VNAME_3") = Trim(dtSrc.Rows(srcRowIndex + 1).Item("VNAM") & "")
                    drRaum.Item("FNAME_3") = Trim(dtSrc.Rows(srcRowIndex + 1).Item("FNAM") & "")
                    drRaum.Item("PERSIMG_3") = dtSrc.Rows(srcRowIndex + 1).Item("PERSIMG")
                    drRaum.Item("ORGBEZ_3") = dtSrc.Rows(srcRowIndex + 1).Item("ORGBEZ")
                End If
                ' PNAME is written after the other fields, with its own bounds checks. For
                ' example, with srcRowIndex = 4 and 5 rows, only PNAME_2 is set.
                If (srcRowIndex + 0) < dtSrc.Rows.Count Then
                    drRaum.Item("PNAME_2") = dtSrc.Rows(srcRowIndex + 0).Item("PNAME")
                End If
                If (srcRowIndex + 1) < dtSrc.Rows.Count Then
                    drRaum.Item("PNAME_3") = dtSrc.Rows(srcRowIndex + 1).Item("PNAME")
                End If
            ' Same pattern as case 2, shifted to slots 1 to 3. Up to three consecutive rows are
            ' corrected first.
            Case 3
                If (srcRowIndex + 0) < dtSrc.Rows.Count Then
                    CorrectATITByLPA(dtSrc.Rows(srcRowIndex + 0))
                End If
                If (srcRowIndex + 1) < dtSrc.Rows.Count Then
                    CorrectATITByLPA(dtSrc.Rows(srcRowIndex + 1))
                End If
                If (srcRowIndex + 2) < dtSrc.Rows.Count Then
                    CorrectATITByLPA(dtSrc.Rows(srcRowIndex + 2))
                End If

                ' As in case 2, the slot-1 titles come from drSrc rather than from
                ' dtSrc.Rows(srcRowIndex).
                FillTitel(drRaum, drSrc, 1)
                FillTITO(dtSrc.Rows(srcRowIndex + 0), drRaum, 1)
                drRaum.Item("TITU_1") = Trim(Trim("" & dtSrc.Rows(srcRowIndex + 0).Item("AKGR2K")) & " " & dtSrc.Rows(srcRowIndex + 0).Item("FTITL"))
                drRaum.Item("VNAME_1") = Trim(dtSrc.Rows(srcRowIndex + 0).Item("VNAM") & "")
                drRaum.Item("FNAME_1") = Trim(dtSrc.Rows(srcRowIndex + 0).Item("FNAM") & "")
                drRaum.Item("PERSIMG_1") = dtSrc.Rows(srcRowIndex + 0).Item("PERSIMG")
                drRaum.Item("ORGBEZ_1") = dtSrc.Rows(srcRowIndex + 0).Item("ORGBEZ")
                If (srcRowIndex + 1) < dtSrc.Rows.Count Then
                    FillTitel(drRaum, dtSrc.Rows(srcRowIndex + 1), 2)
                    FillTITO(dtSrc.Rows(srcRowIndex + 1), drRaum, 2)
                    drRaum.Item("TITU_2") = Trim(Trim("" & dtSrc.Rows(srcRowIndex + 1).Item("AKGR2K")) & " " & dtSrc.Rows(srcRowIndex + 1).Item("FTITL"))
                    drRaum.Item("VNAME_2") = Trim(dtSrc.Rows(srcRowIndex + 1).Item("VNAM") & "")
                    drRaum.Item("FNAME_2") = Trim(dtSrc.Rows(srcRowIndex + 1).Item("FNAM") & "")
                    drRaum.Item("PERSIMG_2") = dtSrc.Rows(srcRowIndex + 1).Item("PERSIMG")
                    drRaum.Item("ORGBEZ_2") = dtSrc.Rows(srcRowIndex + 1).Item("ORGBEZ")
                End If
                If (srcRowIndex + 2) < dtSrc.Rows.Count Then
                    FillTitel(drRaum, dtSrc.Rows(srcRowIndex + 2), 3)
                    FillTITO(dtSrc.Rows(srcRowIndex + 2), drRaum, 3)
                    drRaum.Item("TITU_3") = Trim(Trim("" & dtSrc.Rows(srcRowIndex + 2).Item("AKGR2K")) & " " & dtSrc.Rows(srcRowIndex + 2).Item("FTITL"))
                    drRaum.Item("VNAME_3") = Trim(dtSrc.Rows(srcRowIndex + 2).Item("VNAM") & "")
                    drRaum.Item("FNAME_3") = Trim(dtSrc.Rows(srcRowIndex + 2).Item("FNAM") & "")
                    drRaum.Item("PERSIMG_3") = dtSrc.Rows(srcRowIndex + 2).Item("PERSIMG")
                    drRaum.Item("ORGBEZ_3") = dtSrc.Rows(srcRowIndex + 2).Item("ORGBEZ")
                End If
                If (srcRowIndex + 0) < dtSrc.Rows.Count Then
                    drRaum.Item("PNAME_1") = dtSrc.Rows(srcRowIndex + 0).Item("PNAME")
                End If
                If (srcRowIndex + 1) < dtSrc.Rows.Count Then
                    drRaum.Item("PNAME_2") = dtSrc.Rows(srcRowIndex + 1).Item("PNAME")
                End If
                If (srcRowIndex + 2) < dtSrc.Rows.Count Then
                    drRaum.Item("PNAME_3") = dtSrc.Rows(srcRowIndex + 2).Item("PNAME")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes tPCnt people into slots 1 to tPCnt, with no upper limit of three. Only the columns
    ''' named in MULTIFIELD_COLS are filled. Unlike the default layout, it does not call
    ''' CorrectATITByLPA and does not trim VNAM or FNAM.
    ''' </summary>
    Private Sub IndividualNameFieldDeploy(ByRef tsnamecnt As Integer, ByVal drRaum As DataRow, ByVal drSrc As DataRow, ByRef tPCnt As Integer, ByVal dtSrc As DataTable, ByRef srcRowIndex As Integer)
        ' Person i is read from row srcRowIndex + i - 1. For example, srcRowIndex = 5 and tPCnt =
        ' 2 read rows 5 and 6 into slots 1 and 2. With tPCnt = 0, nothing is written. Every row
        ' read must exist.
        For i As Integer = 1 To tPCnt
            FillTitel(drRaum, dtSrc.Rows(srcRowIndex + i - 1), i)
            ' Each entry is a format pattern such as "PNAME_{0}". Formatting it with i gives the
            ' target column, for example "PNAME_2".
            For Each s As String In MULTIFIELD_COLS
                Dim ss As String = String.Format(s, i)
                Dim srcRow As DataRow = dtSrc.Rows(srcRowIndex + i - 1)
                ' Patterns are compared in upper case, so the case used in MULTIFIELD_COLS does
                ' not matter. A pattern that matches none of these cases is skipped without any
                ' change.
                Select Case s.ToUpper
                    Case "PNAME_{0}" : drRaum.Item(ss) = srcRow.Item("PNAME")
                    Case "TITO_{0}" : drRaum.Item(ss) = GetTITO(srcRow)
                    Case "VNAME_{0}" : drRaum.Item(ss) = srcRow.Item("VNAM")
                    Case "FNAME_{0}" : drRaum.Item(ss) = srcRow.Item("FNAM")
                    Case "TITU_{0}" : drRaum.Item(ss) = GetTITU(srcRow)
                    Case "PERSIMG_{0}" : drRaum.Item(ss) = srcRow.Item("PERSIMG")
                    Case "VIRTUELLEPERSON_{0}" : drRaum.Item(ss) = srcRow.Item("VIRTUELLEPERSON")
                    Case "GESCHL_{0}" : drRaum.Item(ss) = srcRow.Item("GESCHL")
                    Case "ORGBEZ_{0}" : drRaum.Item(ss) = srcRow.Item("ORGBEZ")
                End Select
            Next
        Next
    End Sub


    ''' <summary>
    ''' Loads cbAbteilungen with the departments of the selected objects. A leading entry "Alle
    ''' Abteilungen" (ID -1) is added, or "Keine Abteilungen gefunden" (ID -2) when no department is
    ''' found.
    ''' </summary>
    Private Sub FillAbtCombo()
        Try
            If (m_datasource.OpenConnection()) Then
                Me.cbAbteilungen.ValueMember = "ID"
                Me.cbAbteilungen.DisplayMember = "NAME_LANG"
                Dim dtAbt As DataTable
                ' The display text turns each <BR> in NAME_LANG into a space and adds the short
                ' name and RKV_ID in brackets. For example, "Bau<BR>Amt", "BA" and "123" give "Bau
                ' Amt (BA)(123)".
                Dim SQL As String = "SELECT ID,NAME,Replace(NAME_LANG,'<BR>',' ') + ' (' + NAME_KURZ + ')(' + RKV_ID + ')' AS NAME_LANG FROM T_FM_ABTEILUNG" & vbCrLf
                SQL += "WHERE RKV_ID in (" & m_ObjIdsSQLIn & ")" & vbCrLf
                ' Users with a group level of 600 or more see only the departments that
                ' GetAbtsIDsByUser returns.
                If m_SecPolicy.GroupLevel >= 600 Then
                    SQL += " AND ID IN (" & GetAbtsIDsByUser() & ") "
                End If


                ' GROUP BY must repeat the whole display expression, because SQL does not accept
                ' the alias NAME_LANG there. It also removes duplicate rows.
                SQL += " GROUP BY ID,NAME,Replace(NAME_LANG,'<BR>',' ') + ' (' + NAME_KURZ + ')(' + RKV_ID + ')'" & vbCrLf
                SQL += " ORDER BY Replace(NAME_LANG,'<BR>',' ') + ' (' + NAME_KURZ + ')(' + RKV_ID + ')'"


                dtAbt = m_datasource.RunQuery(SQL)

                ' The placeholder row is built from the query's own schema and inserted at index
                ' 0, so it is the first item shown. Callers can check the ID for -1 or -2.
                If (dtAbt.Rows.Count = 0) Then


                    Dim drAbt As DataRow = dtAbt.NewRow
                    drAbt.Item("ID") = "-2"
                    drAbt.Item("NAME_LANG") = "Keine Abteilungen gefunden"
                    dtAbt.Rows.InsertAt(drAbt, 0)
                Else
                    Dim drAbt As DataRow = dtAbt.NewRow
                    drAbt.Item("ID") = "-1"
                    drAbt.Item("NAME_LANG") = "Alle Abteilungen"
                    dtAbt.Rows.InsertAt(drAbt, 0)
                End If

                cbAbteilungen.DataSource = dtAbt


            End If

            ' This close also runs when OpenConnection returned False. The catch block closes the
            ' connection again and shows the whole exception text.
            m_datasource.CloseConnection()
        Catch ex As Exception
            If m_datasource IsNot Nothing Then
                m_datasource.CloseConnection()

            End If
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills cbGVersion with the versions where ber_id = 1 for the first object and preselects the
    ''' version marked as Bestand.
    ''' </summary>
    Private Sub FillGVersionCombo()
        Try
            m_datasource.OpenConnection()

            cbGVersion.ValueMember = "ID"
            cbGVersion.DisplayMember = "VersionsNAME"

            ' Versions with bestand = 1 get " (Bestand)" after their name, so the existing-state
            ' version is visible in the list.
            Dim sSQL As String = "select id,case when bestand = 1 then [name] + ' (Bestand)' else [Name] end as versionsname," & vbTab & "bestand "
            ' The filter uses the first six characters of m_ObjIds(0), with quotes doubled. LIKE
            ' without wildcards acts as an exact match. Shorter ids throw here, and the error is
            ' reported by the catch block.
            sSQL += "from t_fm_version where rkv_id like '" & m_ObjIds(0).Substring(0, 6).Replace("'", "''") & "' and ber_id = 1 "

            cbGVersion.DataSource = m_datasource.RunQuery(sSQL)
            ' Bestandsid suchen
            sSQL = "select id from t_fm_version where rkv_id like '" & m_ObjIds(0).Substring(0, 6).Replace("'", "''") & "' and ber_id = 1 and bestand =1"
            ' If no Bestand version exists, Rows(0) throws. The catch block then shows the error,
            ' and the list stays filled without a selection.
            Dim drBestand As DataRow = m_datasource.RunQuery(sSQL).Rows(0)
            cbGVersion.SelectedValue = drBestand.Item("ID")


            m_datasource.CloseConnection()
        Catch ex As Exception
            MsgBox("Fehler beim Abfragen der Grobbelegungsversionen." & vbCrLf & ex.ToString, MsgBoxStyle.Critical, "Fehler...")
            If m_datasource IsNot Nothing Then
                m_datasource.CloseConnection()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads all norms, sorted by text. Errors are passed to LogHandler.ShowError, and this method
    ''' does not open or close the connection.
    ''' </summary>
    Private Sub FillNormCombo()
        Dim sSQL As String
        Try
            Me.cbNorm.ValueMember = "FLNORM_ID"
            Me.cbNorm.DisplayMember = "FLNORM_TEXT"

            sSQL = "select * from t_flnorm order by flnorm_text"

            Me.cbNorm.DataSource = m_datasource.RunQuery(sSQL)

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(TSAusgabe), "Fehler beim Abfragen der Normen " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the A titles on a source row in place when its department starts or ends with "LPA".
    ''' For example, "LPA-Nord" and "Nord-LPA" qualify, but "lpa-Nord" does not, because the
    ''' comparison is case-sensitive.
    ''' </summary>
    Private Sub CorrectATITByLPA(ByVal dr As DataRow)
        Dim Abteilung As String = dr.Item("Abteilung").ToString
        ' Values shorter than three characters are skipped, so Substring(0, 3) cannot fail. DBNull
        ' turns into an empty string through ToString.
        If Abteilung = String.Empty OrElse Abteilung.Length < 3 Then
            Exit Sub
        End If
        If Abteilung.Substring(0, 3) = "LPA" OrElse Microsoft.VisualBasic.Strings.Right(Abteilung, 3) = "LPA" Then
            dr.Item("ATITL") = ""
            dr.Item("ATITK") = ""
        End If
    End Sub


    ''' <summary>
    ''' For each name in TITEL_COLS, copies the source column into the column with the same name
    ''' plus "_" and the index. For a name X and index 2, the target is "X_2". DBNull is written as
    ''' an empty string.
    ''' </summary>
    Private Sub FillTitel(ByVal drDest As DataRow, ByVal drSrc As DataRow, ByVal indexTitel As Integer)
        For Each tCol As String In TITEL_COLS
            drDest.Item(tCol & "_" & CStr(indexTitel)) = drSrc.Item(tCol).ToString & ""
        Next
    End Sub

    ''' <summary>
    ''' Adds an RTF superscript feminine ending after each known abbreviation. For example, "Mag.
    ''' Dr." becomes "Mag.\super a\nosupersub  Dr.\super in\nosupersub". The space after \nosupersub
    ''' ends the RTF control word.
    ''' </summary>
    Private Function GenderAKGRK(ByVal akgrk As String) As String
        Dim res As String = akgrk
        res = res.Replace("Mag.", "Mag.\super a\nosupersub ")
        res = res.Replace("Dr.", "Dr.\super in\nosupersub ")
        res = res.Replace("Ing.", "Ing.\super in\nosupersub ")
        res = res.Replace("Prof.", "Prof.\super in\nosupersub ")
        res = res.Replace("DI.", "DI.\super in\nosupersub ")
        res = res.Replace("Päd.", "Päd.\super in\nosupersub ")
        res = res.Replace("Med.", "Med.\super in\nosupersub ")
        ' Replace is case-sensitive, so the earlier "Dr." rule does not change "DDR.", and this
        ' rule handles it on its own.
        res = res.Replace("DDR.", "DDR.\super in\nosupersub ")
        res = res.Replace("Doz.", "Doz.\super in\nosupersub ")
        res = res.Replace("IngDWI", "Ing\super in\nosupersub DWI\super in\nosupersub ")
        res = res.Replace("Diplom-Kulturw.", "Diplom-Kulturw.\super in\nosupersub ")

        ' The result is wrapped as a complete RTF document, so a TITO column holds RTF for
        ' gendered titles and plain text otherwise.
        res = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1031\viewkind4\uc1 " & Trim(res) & "}"


        Return res
    End Function
    ''' <summary>
    ''' Stores the GetTITO text in the slot column, for example TITO_3 when titoNum is 3.
    ''' </summary>
    Private Sub FillTITO(ByVal drSrc As DataRow, ByVal drRaum As DataRow, ByVal titoNum As Integer)
        Dim tito As String = GetTITO(drSrc)
        drRaum.Item("TITO_" & titoNum.ToString) = tito
    End Sub
    ''' <summary>
    ''' Builds the title shown before the name from ATITK, BTITK and AKGRK. Only the outer spaces
    ''' are trimmed, so an empty BTITK leaves two spaces, as in "Dr.  MSc".
    ''' </summary>
    Private Function GetTITO(ByVal row As DataRow) As String
        ' Prüfen ob Feminine Ansprachen erwünscht vom Nutzer
        Dim atitk As String = row.Item("ATITK").ToString.Trim
        Dim btitk As String = row.Item("BTITK").ToString.Trim
        Dim akgrk As String = row.Item("AKGRK").ToString.Trim
        Dim titoString As String = Trim(atitk & " " & btitk & " " & akgrk)
        ' Gendering applies only when the document enables it and GESCHL is "W" in any case.
        If m_Doc.GenderTitles AndAlso row.Item("GESCHL").ToString.ToUpper = "W" Then
            titoString = GenderAKGRK(titoString)
        End If
        Return titoString
    End Function
    ''' <summary>
    ''' Builds the title shown after the name. An empty AKGR2K leaves no leading space, because the
    ''' outer Trim removes it.
    ''' </summary>
    Private Function GetTITU(ByVal row As DataRow) As String
        Return Trim(Trim("" & row.Item("AKGR2K")) & " " & row.Item("FTITL"))
    End Function

    ''' <summary>
    ''' Turns a TSNR into a 15-character key padded on the left with "$". Negative numbers map to
    ''' "A" followed by a letter counted down from "Z", numbers map to "B" followed by the value,
    ''' other text maps to "A", and an empty value maps to fifteen "Z" characters.
    ''' </summary>
    Private Function GenerateSortKey(ByVal TSNR As String) As String
        'TSNRn werden invertiert. (TSNR -1 kommt an Stelle 1)
        'Alphanueberschriften stehen am Schluss (alphanum. NULL-Werte)
        Dim tit As String
        Dim MaxLen As Integer = 15 ' ist das Maximum des Raumkommentar
        Dim MaxZ As String = New String("Z"c, MaxLen)
        Dim MaxDollar As String = New String("$"c, MaxLen)
        Dim TSNR2 As String = String.Empty

        ' An empty TSNR gets the highest key, so under ordinal comparison it sorts after every
        ' other key.
        If TSNR = String.Empty Then
            TSNR2 = MaxZ
        Else
            ' For "-1", Asc("Z") - 1 gives "Y", and Mid(TSNR, 2) gives "1", so the key is "AY1".
            ' "-3" gives "AW3", which sorts before "AY1". Only the first digit after the minus
            ' sign picks the letter.
            If TSNR.StartsWith("-") Then
                'wenn negativ, umwandeln in 9..1
                TSNR2 = "A" & Chr(Asc("Z") - CInt(TSNR.Substring(1, 1))) & Mid(TSNR, 2)
            ElseIf IsNumeric(TSNR.Substring(0, 1)) Then
                ' For example, "12" becomes "B12". Text that starts with a letter leaves TSNR2
                ' empty.
                TSNR2 = "B" & TSNR
            End If
        End If

        If TSNR2 <> String.Empty Then
            ' Padding with "$", which is lower than letters and digits, puts shorter numbers
            ' first. "B9" gets 13 "$" and "B12" gets 12, so "B9" sorts before "B12". Keys longer
            ' than 15 characters lose their leftmost characters.
            tit = Microsoft.VisualBasic.Strings.Right(MaxDollar & TSNR2, MaxLen) 'auf die Maximallänge aller Titel auffüllen.
        Else
            ' The bare key "A" sorts after all padded keys, because "A" is higher than "$".
            tit = "A"
        End If

        Return tit
    End Function
    ''' <summary>
    ''' Parses comma-separated integers into a Color ARGB value. Three parts give an opaque colour.
    ''' Otherwise the first part is the alpha value, so "128,255,0,0" gives semi-transparent red.
    ''' </summary>
    Private Function FromStringColor(ByVal color As String) As Integer
        Dim rgbParts() As String = color.Split(","c)

        If rgbParts.Length = 3 Then
            Return System.Drawing.Color.FromArgb(CInt(rgbParts(0)), CInt(rgbParts(1)), CInt(rgbParts(2))).ToArgb
        Else
            Return System.Drawing.Color.FromArgb(CInt(rgbParts(0)), CInt(rgbParts(1)), CInt(rgbParts(2)), CInt(rgbParts(3))).ToArgb
        End If
    End Function
#End Region

#Region "Events"


    ''' <summary>
    ''' The old table is disposed and a full garbage collection is forced before
    ''' RefreshRaumDataTable runs, so the memory of a large result can be freed before the new one
    ''' is built.
    ''' </summary>
    Private Sub cmdQueryData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQueryData.Click
        If m_dtRaum IsNot Nothing Then
            m_dtRaum.Dispose()
        End If
        m_dtRaum = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
        RefreshRaumDataTable()
        m_Abfrage = False
    End Sub
    ''' <summary>
    ''' The dialog edits the page settings of prnDoc directly. The settings are saved and the label
    ''' refreshed whether the user confirms or cancels.
    ''' </summary>
    Private Sub cmdPrinterSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrinterSettings.Click
        Dim pageSetup As PageSetupDialog = New PageSetupDialog()
        pageSetup.Document = Me.prnDoc
        pageSetup.ShowDialog(Me)


        SaveProperties()
        UpdatePrintInfoLabel()
    End Sub
    ''' <summary>
    ''' The data is queried again before every preview, so the preview always reflects the current
    ''' filter.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPreview.Click

        RefreshRaumDataTable()
        If Me.m_dtRaum Is Nothing OrElse Me.m_dtRaum.Rows.Count = 0 Then
            MsgBox("Der ausgewählte Filter ergab keine Daten, Vorschau kann nicht angezeigt werden!", MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If
        ' The flag is set before the dialog opens and is not reset in this method.
        m_PrintPreview = True
        Dim prnController As Drawing.Printing.PrintController = prnDoc.PrintController
        prnDialog.ShowDialog(Me)
        ' Mono's preview leaves its own controller on the document; printing then makes no pages.
        prnDoc.PrintController = prnController
    End Sub

#End Region

End Class
