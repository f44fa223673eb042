' Partial class for a WinForms user control that prepares print output. On Load it reads the
' security policies, builds an empty room DataTable sized by the document's names per row, and
' reads object and floor IDs from the current drawing into shared fields that drive the combos and
' option buttons. It then applies the document's or stored printer settings to prnDoc, and
' SaveProperties writes them back. CheckRights must run before GetCurrentDrawingData, which reads
' the policy fields it sets. m_ControlLoaded separates the first load from later reloads.
Imports TORTERIO.BLL.DRARALIO
Imports TORTERIO
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Common
Imports TORTERIO.XMLStructure
Imports TORTERIO.PlugInLib

Partial Public Class TSAusgabe
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Replaced by CreateRoomDataTable in LoadInitialData, and by RefreshRaumDataTable when it is
    ''' Nothing or has no rows.
    ''' </summary>
    Private m_dtRaum As New DataTable
    Private m_Abfrage As Boolean = False
    Private m_PrintPreview As Boolean = False

    ''' <summary>
    ''' CreateRoomDataTable adds each prefix once per name slot with suffixes _1 to _maxDataCount,
    ''' for example AKGRK_1, AKGRK_2, AKGRK_3 when three names fit a row.
    ''' </summary>
    Public ReadOnly TITEL_COLS() As String = {"AKGRK", "AKGRL", "ATITK", "ATITL", "BTITK", "BTITL", "FTITK", "FTITL", "AKGR2K", "AKGR2L"}
    ''' <summary>
    ''' Format patterns whose {0} is replaced by the slot index 0 to maxDataCount; only the PERSIMG_
    ''' pattern yields Byte() columns, all others are strings.
    ''' </summary>
    Public ReadOnly MULTIFIELD_COLS() As String = {"PNAME_{0}", "TITO_{0}", "VNAME_{0}", "FNAME_{0}", "TITU_{0}", "PERSIMG_{0}", "ORGBEZ_{0}", "VirtuellePerson_{0}", "GESCHL_{0}"}



    ''' <summary>
    ''' Only stores the references; no data is read until the Load event runs LoadInitialData.
    ''' </summary>
    Public Sub New(ByVal seriendruck As SerienDruckDokument, ByVal DataSource As TORTERIODataSource, _
                   ByVal SecPol As DRARALIOSecurityPolicy, ByVal pluginManager As PlugInManager)
        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        m_Doc = seriendruck
        m_datasource = DataSource
        m_SecPolicy = SecPol
        m_PluginManager = pluginManager
        lblDataInfo.Text = ""

        hlp.InitializeHelpNamespaceFromType(GetType(TSMain))
    End Sub

    Private m_Reload As Boolean = False
    ''' <summary>
    ''' Set to True only after the first Load finishes, so GetCurrentDrawingData initializes the
    ''' option buttons just once and later reloads keep the user's choice.
    ''' </summary>
    Private m_ControlLoaded As Boolean = False

    Private Sub TSAusgabe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' LoadProperties already refreshes the label, but if LoadInitialData fails before reaching
        ' it, the next call still shows the current printer.
        LoadInitialData()
        UpdatePrintInfoLabel()
        m_ControlLoaded = True
    End Sub


    Private Sub UpdatePrintInfoLabel()
        ' Width and height come in hundredths of an inch, so an A4 portrait page reads like
        ' "Printer | A4 (827x1169) | Hochformat".
        lblPrintConfig.Text = String.Format("{0} | {1} ({2}x{3}) | {4}", prnDoc.PrinterSettings.PrinterName, prnDoc.DefaultPageSettings.PaperSize.Kind, _
                                            prnDoc.DefaultPageSettings.PaperSize.Width, prnDoc.DefaultPageSettings.PaperSize.Height, _
                                            If(prnDoc.DefaultPageSettings.Landscape, "Querformat", "Hochformat"))
    End Sub


    ''' <summary>
    ''' Any exception is shown. A failure stops the remaining steps, including registering
    ''' FormClosing and loading the printer settings.
    ''' </summary>
    Public Sub LoadInitialData()
        Try
            ' Keeps the grid to its designed columns instead of one per DataTable column.
            dgObjekte.AutoGenerateColumns = False
            ' Must precede the next lines, which read m_SecPolicyExtern, and
            ' GetCurrentDrawingData, which reads the Belegung policies.
            CheckRights()
            cmdEdit.Visible = m_SecPolicyExtern.AllowRead
            optSchema.Visible = m_SecPolicyExtern.AllowRead
            chkExterne.Visible = m_SecPolicy.AllowRead
            ' The table layout depends only on the document's names per row, so it is built before
            ' any drawing data is read.
            m_dtRaum = CreateRoomDataTable(GetNamesPerRow())
            GetCurrentDrawingData()
            prnDoc.DocumentName = "der Druckvorbereitung."
            LoadDGobjekte()

            ' The department and version combos are filled only when the drawing yielded object
            ' IDs as an SQL IN string.
            If m_ObjIdsSQLIn <> String.Empty Then
                FillAbtCombo()
                FillGVersionCombo()
            End If

            FillNormCombo()
            ' Each call of this public method adds another subscription to the parent form's
            ' FormClosing event.
            AddHandler ParentForm.FormClosing, AddressOf Me.ParentFormClosing
            LoadProperties()
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSAusgabe), "Fehler beim Laden der Druckdaten" & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub CheckRights()
        ' All four policies are kept in fields; the Best and Plan policies decide which radio
        ' buttons GetCurrentDrawingData enables.
        m_SecPolicyBelegung = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvidedNameBelegung)
        m_SecPolicyBelegungBest = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvNameBelegungBestand)
        m_SecPolicyBelegungPlan = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvNameBelegungPlanung)
        m_SecPolicyExtern = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvNameExtern)
    End Sub


    Private Sub ParentFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)

    End Sub


    Private Sub LoadProperties()

        ' A printer named by the document takes precedence; the stored property is read only when
        ' the document names none, and falls back to prnDoc's current printer.
        Dim RawPrinterName As String = m_Doc.PrinterNames

        If RawPrinterName = String.Empty Then
            RawPrinterName = PropertyService.Get(Of String)("RKVView.Tuerschilder.Printer.PrinterName", prnDoc.PrinterSettings.PrinterName)
        End If

        ' Entries are separated by ";" and each is a Like pattern compared in lower case, so
        ' "*laser*;hp*" matches either. Because installed printers form the outer loop, the first
        ' installed printer matching any pattern wins, not the first pattern.
        Dim PrinterNames = RawPrinterName.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim PrinterGefunden As Boolean = False
        For Each Printer As String In Drawing.Printing.PrinterSettings.InstalledPrinters
            For Each PrinterName As String In PrinterNames
                If Printer.ToLower() Like PrinterName.ToLower() Then
                    PrinterGefunden = True
                    prnDoc.PrinterSettings.PrinterName = Printer
                    ' Paper is matched by name, ignoring case; with no match, or no PapierName,
                    ' the paper size stays unchanged.
                    If m_Doc.PapierName <> String.Empty Then
                        For Each ps As Drawing.Printing.PaperSize In prnDoc.PrinterSettings.PaperSizes
                            If ps.PaperName.ToLower() = m_Doc.PapierName.ToLower() Then
                                prnDoc.DefaultPageSettings.PaperSize = ps
                                Exit For
                            End If
                        Next

                    End If

                    prnDoc.DefaultPageSettings.PaperSource.RawKind = PropertyService.Get(Of Int32)("RKVView.Tuerschilder.Printer.PaperSourceKind", prnDoc.DefaultPageSettings.PaperSource.RawKind)
                    ' The stored Landscape property overrides the document, whose PapierLandscape
                    ' serves only as the default when nothing is stored.
                    prnDoc.DefaultPageSettings.Landscape = PropertyService.Get(Of Boolean)("RKVView.Tuerschilder.Printer.Landscape", m_Doc.PapierLandscape)
                    Exit For
                End If
            Next
            ' With no match at all, prnDoc keeps its current printer, paper and orientation.
            If PrinterGefunden Then Exit For
        Next
        UpdatePrintInfoLabel()
    End Sub

    ''' <summary>
    ''' Of the printer keys written here, LoadProperties reads back only PrinterName (and only when
    ''' the document names no printer), PaperSourceKind and Landscape.
    ''' </summary>
    Private Sub SaveProperties()

        ' Any failure is swallowed, so values set before it stay in PropertyService but Save is
        ' not reached.
        Try
            PropertyService.[Set](Of String)("RKVView.Tuerschilder.Printer.PaperName", prnDoc.DefaultPageSettings.PaperSize.PaperName)
            PropertyService.[Set](Of Int32)("RKVView.Tuerschilder.Printer.PaperWidth", prnDoc.DefaultPageSettings.PaperSize.Width)
            PropertyService.[Set](Of Int32)("RKVView.Tuerschilder.Printer.PaperHeight", prnDoc.DefaultPageSettings.PaperSize.Height)
            PropertyService.[Set](Of String)("RKVView.Tuerschilder.Printer.PaperSourceName", prnDoc.DefaultPageSettings.PaperSource.SourceName)
            PropertyService.[Set](Of Int32)("RKVView.Tuerschilder.Printer.PaperSourceKind", prnDoc.DefaultPageSettings.PaperSource.RawKind)
            PropertyService.[Set](Of Boolean)("RKVView.Tuerschilder.Printer.Landscape", prnDoc.DefaultPageSettings.Landscape)
            PropertyService.[Set](Of String)("RKVView.Tuerschilder.Printer.PrinterName", prnDoc.PrinterSettings.PrinterName)
            ' Serialized with ToGVersString; FromGversionString parses this format back.
            PropertyService.[Set](Of String)("RKVView.Tuerschilder.AusgabeDlg.GrobVersionen", ToGVersString(m_GVersions))
            PropertyService.Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Parses "ID$value|ID$value"; "123456$A|654321$B" gives 123456→A and 654321→B. Mid is 1-based,
    ''' so IndexOf("$") + 2 starts right after the "$". For a duplicate ID the first value is kept.
    ''' A part without "$" makes Substring get length -1, which throws. An empty string gives an
    ''' empty dictionary.
    ''' </summary>
    Private Function FromGversionString(ByVal GVersStr As String) As System.Collections.Specialized.StringDictionary

        Dim ResDict As New System.Collections.Specialized.StringDictionary

        If GVersStr <> String.Empty Then
            Dim GVParts = GVersStr.Split(New Char() {"|"c})
            For Each GV As String In GVParts
                Dim GVID As String = GV.Substring(0, GV.IndexOf("$"))
                If Not ResDict.ContainsKey(GVID) Then
                    ResDict.Add(GVID, Mid(GV, GV.IndexOf("$") + 2))
                End If
            Next
        End If

        Return ResDict
    End Function

    ''' <summary>
    ''' Only keys of exactly six characters with a non-null value are written; "$" is removed from
    ''' values so that parsing, which splits at the first "$", restores the same value. The trailing
    ''' "|" is trimmed, and Nothing or an empty dictionary gives an empty string.
    ''' </summary>
    Private Function ToGVersString(ByVal GVersDict As Specialized.StringDictionary) As String


        Dim ResStr As String = String.Empty
        If Not GVersDict Is Nothing Then

            For Each k As String In GVersDict.Keys
                If k.Length = 6 AndAlso GVersDict(k) IsNot Nothing Then
                    ResStr = ResStr & k & "$" & GVersDict(k).Replace("$", "") & "|"
                End If
            Next
        End If

        ResStr = ResStr.TrimEnd(New [Char]() {"|"c})

        Return ResStr
    End Function


    Private Function CreateRoomDataTable(ByVal nameCount As Integer) As DataTable
        Dim dt As New DataTable
        dt.TableName = "TS"
        dt.Columns.Add("AUSWAHL", GetType(Boolean))
        dt.Columns.Add("RKV_ID", GetType(String))
        dt.Columns.Add("RKV_ELEMENT_UID", GetType(String))
        dt.Columns.Add("PERSCNT", GetType(String))
        dt.Columns.Add("RAUMNR", GetType(String))
        dt.Columns.Add("NUTZUNG", GetType(String))
        dt.Columns.Add("TSNR", GetType(String))
        dt.Columns.Add("RBNR", GetType(String))
        dt.Columns.Add("PERSONEN", GetType(String))
        dt.Columns.Add("PERSONEN_CRLF", GetType(String))
        dt.Columns.Add("PERSONEN_CRLF_NachnameVorname", GetType(String))
        dt.Columns.Add("ABTEILUNG", GetType(String))
        dt.Columns.Add("UABTEILUNG", GetType(String))
        dt.Columns.Add("BEMERKUNG", GetType(String))

        dt.Columns.Add("ABTEILUNG_Z1", GetType(String))
        dt.Columns.Add("ABTEILUNG_Z2", GetType(String))

        dt.Columns.Add("ABTEILUNG_Z1_CONST", GetType(String))
        dt.Columns.Add("ABTEILUNG_Z2_CONST", GetType(String))

        dt.Columns.Add("DIREKTION_Z1", GetType(String))
        dt.Columns.Add("DIREKTION_Z2", GetType(String))

        dt.Columns.Add("DIRAB_Z1", GetType(String))
        dt.Columns.Add("DIRAB_Z2", GetType(String))
        dt.Columns.Add("DIRAB_Z3", GetType(String))

        dt.Columns.Add("TSNR_T1", GetType(String))
        dt.Columns.Add("TSNR_T2", GetType(String))
        dt.Columns.Add("TSNR_T3", GetType(String))

        dt.Columns.Add("BEMERKUNG_1", GetType(String))
        dt.Columns.Add("BEMERKUNG_2", GetType(String))
        dt.Columns.Add("BEMERKUNG_3", GetType(String))
        dt.Columns.Add("BEMERKUNG_4", GetType(String))


        ' Adds ten fixed remark columns, BEMERKUNG_FIX_1 to BEMERKUNG_FIX_10.
        For i As Integer = 1 To 10
            dt.Columns.Add("BEMERKUNG_FIX_" & i, GetType(String))
        Next

        Dim maxDataCount As Integer
        ' Limits the slot count to the range 3 to 40: a count of 1 gives 3, and 55 gives 40.
        If nameCount > 40 Then
            maxDataCount = 40
        ElseIf nameCount < 3 Then
            maxDataCount = 3
        Else
            maxDataCount = nameCount
        End If

        ' The inclusive range from 0 creates maxDataCount + 1 slots; with 3 that is indices 0 to
        ' 3, so 4 × 9 = 36 columns, whereas the title columns below start at 1 and give 3 × 10 =
        ' 30.
        For i As Integer = 0 To maxDataCount
            For Each col As String In MULTIFIELD_COLS
                ' The pattern is upper-cased before Like, so only PERSIMG_{0} matches and becomes
                ' a byte array column for image data.
                If col.ToUpper Like "PERSIMG*" Then
                    dt.Columns.Add(String.Format(col, i), GetType(Byte()))
                Else
                    dt.Columns.Add(String.Format(col, i), GetType(String))
                End If
            Next
        Next

        For Each col As String In TITEL_COLS
            For i As Integer = 1 To maxDataCount
                dt.Columns.Add(col & "_" & i, GetType(String))
            Next
        Next

        dt.Columns.Add("SYMBOL", GetType(String))
        dt.Columns.Add("SORTKEY", GetType(String))
        dt.Columns.Add("BTTEXT", GetType(String))
        dt.Columns.Add("DUMMY", GetType(String))
        dt.Columns.Add("DIREKTION", GetType(String))



        dt.Columns.Add("OBJBEZ", GetType(String))
        dt.Columns.Add("RBEZL1", GetType(String))
        dt.Columns.Add("RBEZL2", GetType(String))
        dt.Columns.Add("RBEZL3", GetType(String))
        dt.Columns.Add("RBEZL4", GetType(String))
        dt.Columns.Add("RBEZL5", GetType(String))
        dt.Columns.Add("RAUM_COLOR", GetType(String))
        dt.Columns.Add("RAUM_COLOR_NAME", GetType(String))
        dt.Columns.Add("KST1", GetType(String))
        dt.Columns.Add("KST2", GetType(String))
        dt.Columns.Add("KST3", GetType(String))
        dt.Columns.Add("KST4", GetType(String))
        dt.Columns.Add("KST5", GetType(String))
        dt.Columns.Add("KST6", GetType(String))
        dt.Columns.Add("KSTRAUM", GetType(String))
        dt.Columns.Add("KSTRAUM_CRLF", GetType(String))
        dt.Columns.Add("KSTRAUM_BEREICH", GetType(String))
        dt.Columns.Add("KSTRAUM_BEREICH_CRLF", GetType(String))
        dt.Columns.Add("KSTBEREICH1", GetType(String))
        dt.Columns.Add("KSTBEREICH2", GetType(String))
        dt.Columns.Add("FLNUTZ_KAT_EB4", GetType(String))

        dt.Columns.Add("DBAbteilungLang", GetType(String))
        dt.Columns.Add("DBAbteilungKurz", GetType(String))
        dt.Columns.Add("DBAbteilungName", GetType(String))

        Return dt
    End Function
    Private Sub GetCurrentDrawingData()

        Try
            m_ObjIds = ObjectKeyProvider.GetObjIds_FromROOMs_Arr()

            ' With no object IDs, the else branch disables every output control and reports the
            ' empty drawing in the form title and the label.
            If m_ObjIds IsNot Nothing AndAlso m_ObjIds.Length > 0 Then
                m_FloorIds = ObjectKeyProvider.GetFloorIds_FromROOMs_Arr()
                m_SelectedElementsSQLIn = ObjectKeyProvider.GetRKVIds_FromCurrentSel_SQLIn("NETTOFLAECHE")
                m_ObjIdsSQLIn = ObjectKeyProvider.GetObjIds_FromROOMs_SQLIn()
                m_FloorIdsSQLIn = ObjectKeyProvider.GetFloorIds_FromROOMs_SQLIn()
                ' Takes the first 6 characters of the first object ID, before the sort below, so
                ' the ID must have at least 6 characters. A shorter ID throws here and is
                ' shown by the catch, which skips every step after it.
                m_LiegId = m_ObjIds(0).Substring(0, 6)

                If Not m_ControlLoaded Then

                    ' On the first load the selection option is enabled and preselected only when
                    ' the current selection yields element IDs; otherwise the whole-drawing option
                    ' is checked.
                    optSel.Enabled = m_SelectedElementsSQLIn <> String.Empty
                    optSel.Checked = m_SelectedElementsSQLIn <> String.Empty
                    optGes.Checked = Not optSel.Checked
                    optSchema.Enabled = True

                End If

                ' Sorted only after m_LiegId was taken, so m_LiegId comes from the first ID in the
                ' provider's order.
                Array.Sort(m_ObjIds)
                ' After the first load the object list is rebuilt only when optSchema is
                ' unchecked; "Alle Objekte" is inserted at index 0, so real IDs start at index 1.
                If Not m_ControlLoaded OrElse Not optSchema.Checked Then
                    Dim lObjs As New List(Of String)
                    lObjs.AddRange(m_ObjIds)
                    lObjs.Insert(0, "Alle Objekte")
                    cbObjekte.DataSource = lObjs
                End If
            Else

                cbObjekte.Enabled = False
                cbAbteilungen.Enabled = False
                cbGVersion.Enabled = False
                cmdErstellen.Enabled = False
                cmdPreview.Enabled = False
                cmdPrinterSettings.Enabled = False
                optGes.Enabled = False
                optLieg.Enabled = False
                optObj.Enabled = False
                optSel.Enabled = False
                optSchema.Enabled = True
                cmdQueryData.Enabled = False
                ParentForm.Text = "RKV-View - Keine Liegenschafts- oder Objektdaten in der aktuellen Zeichnung gefunden!"
                lblDataInfo.Text = "Keine Liegenschafts- oder Objektdaten in der aktuellen Zeichnung gefunden!"
            End If

            ' All four are disabled first and then enabled only by read rights, so a user with
            ' neither right gets none.
            radGrobBestand.Enabled = False
            radGrobPlan.Enabled = False
            radDetailBestand.Enabled = False
            radDetailPlan.Enabled = False

            If m_SecPolicyBelegungBest.AllowRead Then
                radGrobBestand.Enabled = True
                radDetailBestand.Enabled = True

            End If

            If m_SecPolicyBelegungPlan.AllowRead Then
                radGrobPlan.Enabled = True
                radDetailPlan.Enabled = True

            End If

            ' When only planning data is readable, both planning radios are checked instead of the
            ' stock radios.
            If Not m_SecPolicyBelegungBest.AllowRead And m_SecPolicyBelegungPlan.AllowRead Then
                radGrobBestand.Checked = False
                radDetailBestand.Checked = False
                radDetailPlan.Checked = True
                radGrobPlan.Checked = True
            End If

        Catch ex As Exception
            ' Errors are shown and the remaining steps are skipped, including the radio button
            ' setup if it has not yet run.
            LogHandler.ShowError(GetType(TSAusgabe), "Fehler beim Lesen der Zeichnungsdaten" & vbNewLine & ex.Message, ex)
        End Try


    End Sub


    ''' <summary>
    ''' Collects the departments of the current user's assignments in versions with BESTAND &lt;&gt;
    ''' 0, plus every department sharing their GRP_ID through the left join. Returns a list such as
    ''' "12, 15, 7".
    ''' </summary>
    Private Function GetAbtsIDsByUser() As String
        Try

            ' Ermitteln aller IDs, die der Benutzer sehen können soll
            Dim sqlAbtsAnders = "Select T_FM_ABTEILUNG.ID, T_FM_ABTEILUNG.GRP_ID, ABTGRP.ID As ABIDS from T_FM_ABTEILUNG" & vbNewLine

            sqlAbtsAnders &= "inner join T_FM_BELEGPERS On T_FM_ABTEILUNG.ID=T_FM_BELEGPERS.ABT_ID" & vbNewLine
            sqlAbtsAnders &= "inner join T_FM_VERSION On T_FM_BELEGPERS.VERSION_ID=T_FM_VERSION.ID" & vbNewLine
            sqlAbtsAnders &= "inner join ixuser On T_FM_BELEGPERS.PNR=ixUser.PNR " & vbNewLine
            sqlAbtsAnders &= "left join T_FM_ABTEILUNG As ABTGRP On T_FM_ABTEILUNG.GRP_ID=ABTGRP.GRP_ID" & vbNewLine
            sqlAbtsAnders &= "WHERE" & vbNewLine
            ' The user ID is concatenated directly into the SQL text.
            sqlAbtsAnders &= "ixUser.id=" & DRARALIOSecurityProvider.CurrentUser.ID & " And" & vbNewLine
            sqlAbtsAnders &= "T_FM_VERSION.BESTAND<>0" & vbNewLine

            Dim abids As String = ""
            Dim dtAbts = m_datasource.RunQuery(sqlAbtsAnders)
            If dtAbts IsNot Nothing AndAlso dtAbts.Rows.Count > 0 Then
                For Each dr As DataRow In dtAbts.Rows
                    ' Each ID is appended together with ", " so that Contains can skip values
                    ' already in the list; the leading ", " keeps 2 from matching the end of 12.
                    If Not (", " & abids).Contains(", " & dr("ID") & ", ") Then abids &= dr("ID") & ", "
                    If Not (", " & abids).Contains(", " & dr("ABIDS") & ", ") Then abids &= dr("ABIDS") & ", "
                Next
            End If


            ' Removes the trailing ", " left by the loop, so "12, 15, " becomes "12, 15".
            abids = abids.TrimEnd(","c, " "c)

            ' With no rows the list becomes " - 1", and an exception returns "-1", so a caller
            ' always gets a non-empty list.
            If abids = String.Empty Then
                abids = " - 1"
            End If

            Return abids
        Catch ex As Exception
        End Try

        Return "-1"
    End Function

    Private Function GetNamesPerRow() As Integer
        Dim nameCount As Integer
        ' For Namen_Individual the explicit count is used; for any other setting the enum's
        ' numeric value serves as the count.
        If m_Doc.NamesPerRow = SerienDruckDokument.NamesPerRowEnum.Namen_Individual Then
            nameCount = m_Doc.NamesPerRowCount
        Else
            nameCount = m_Doc.NamesPerRow
        End If
        Return nameCount
    End Function

    Private Sub RefreshRaumDataTable()
        ' A table that already has rows is kept as it is, so a changed names-per-row setting
        ' applies only once the table is empty or Nothing.
        If m_dtRaum Is Nothing OrElse m_dtRaum.Rows.Count = 0 Then
            Dim nameCount As Integer = GetNamesPerRow()
            m_dtRaum = CreateRoomDataTable(nameCount)
            FillRaumDataTable(nameCount)
        End If
    End Sub

End Class
