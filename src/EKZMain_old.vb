' A plug-in control lets the user pick a property and then objects below it, and fills a
' late-bound Excel template with floor, facade and window figures for those objects. Loading fills
' the property combo from the active project's data source; choosing a property fills the object
' combo, and cmdAdd collects objects into lstObjects and m_listObjekt. Button1 runs ExcelAusgabe,
' which opens the template and reads the plan files of the object's plan folder. It collects
' outline and window segments via GetLinesByThemeRot, then fills three worksheets in turn.
' Messages gather in m_Errors and are shown in lstInfo after the run; m_ExcelApp must be opened
' before any worksheet is fetched.
Imports System.IO
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Windows.Data
Imports ISH.XMLStructure
Imports ISH.PlugInLib
Imports ISH.BLL.LROOE
Imports ISH.ISH2DEngine.ISHGraphObjects
Public Class EKZMain_old
    Inherits AbstractPlugInUC

    ''' <summary>
    ''' One entry of the run log, shown in lstInfo after a report; it holds its severity, text,
    ''' origin label and an optional exception.
    ''' </summary>
    Private Class Msg
        Public Enum MsgType
            [Error]
            Warning
            Info
        End Enum

        Public Type As MsgType
        Public Text As String
        Public Source As String
        Public Ex As System.Exception
        Public TimeStamp As DateTime

        Public Sub New(Type As MsgType, Msg As String, Source As String, Ex As System.Exception)
            Me.Type = Type
            Me.Text = Msg
            Me.Source = Source
            Me.Ex = Ex
            ' The time is taken when the entry is created, so log rows appear in the order the
            ' messages were raised.
            Me.TimeStamp = Now()
        End Sub

        Public ReadOnly Property MsgWithTime As String
            Get
                ' Shows year.month.day hours:minutes:seconds in 24-hour form, then three spaces,
                ' then the message text.
                Return TimeStamp.ToString("yyyy.MM.dd HH:mm:ss") & "   " & Text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Set only by CheckDataSource. It stays Nothing when there is no active project or no data
    ''' source with the configured name, and the queries then fail inside their Try blocks.
    ''' </summary>
    Private m_datasource As ISH.XMLStructure.ISHDataSource
    Private m_SecPolicy As LROOESecurityPolicy
    Private m_Header As ISH.PlugInLib.ucHeader
    ''' <summary>
    ''' Shared across instances and written both in the constructor and on load, so PManager returns
    ''' the manager of the most recently created or loaded instance.
    ''' </summary>
    Private Shared m_PManager As ISH.PlugInLib.PlugInManager
    ''' <summary>
    ''' Mirrors the entries of lstObjects as strings so cmdAdd can reject duplicates without
    ''' scanning the list box.
    ''' </summary>
    Private m_listObjekt As List(Of String) = New List(Of String)
    Public Const ProvidedName As String = "EKZ"
    ''' <summary>
    ''' Holds messages of every severity, not just errors; Button1_Click clears it at the start of
    ''' each run, and CheckForErrors compares against its count.
    ''' </summary>
    Private m_Errors As List(Of Msg) = New List(Of Msg)
    ''' <summary>
    ''' Kept as Object so every Excel call is bound at run time; it is set by OpenExcelApp and set
    ''' back to Nothing by CloseExcelApp.
    ''' </summary>
    Private m_ExcelApp As Object
    ''' <summary>
    ''' Worksheet names looked up in the template workbook by GetWorksheet.
    ''' </summary>
    Private Const WS_Gebaeudegrenzen As String = "GG"
    Private Const WS_Fensterdaten As String = "FE"
    Private Const WS_Endblatt As String = "EA-NWG"
    ''' <summary>
    ''' Always compared in lower case, both against layer names and against ISHEkLine.Type.
    ''' </summary>
    Private Const AussengrenzeLayerName As String = "aussengrenze"

    ''' <summary>
    ''' Report windows keyed by their ID; ReportFormClosing removes an entry when its window closes,
    ''' unless the window's Tag is "IGNORE".
    ''' </summary>
    Private m_ReportWindows As Dictionary(Of Guid, FReports) = New Dictionary(Of Guid, FReports)


    Sub New()
        MyBase.New()
        Me.InitializeComponent()

        ' The security policy is inherited under the plug-in's own name; its AllowRead flag later
        ' decides whether the header shows the reports button.
        Me.m_SecPolicy = LROOESecurityProvider.GetInheritedSecPolicy(ProvidedName)

        Me.hlp.InitializeHelpNamespaceFromType(GetType(EKZMain_old))

        EKZMain_old.m_PManager = PlugInManager
    End Sub


    ''' <summary>
    ''' Order matters here: CheckDataSource must run before LoadComboLiegenschaft, because the
    ''' property query needs m_datasource.
    ''' </summary>
    Sub LIGMan_OnLoad(sender As Object, e As EventArgs) Handles Me.Load
        Me.InitializeControlState()

        EKZMain_old.m_PManager = PlugInManager

        ' The project-change handler is detached again in ContainerFormClosing, so project changes
        ' stop reaching this control once its form closes.
        AddHandler ContainerForm.FormClosing, AddressOf ContainerFormClosing
        AddHandler XMLProject.ActiveProjectChanged, AddressOf ActiveProjectChanged

        Me.CheckDataSource()
        Me.LoadHeader()

        LoadComboLiegenschaft()

    End Sub

    Private Sub LoadHeader()
        m_Header = New ISH.PlugInLib.ucHeader
        Me.panTop.Controls.Add(m_Header)
        m_Header.Title = "Energiekennzahlen"
        ' Users without read rights get no reports button; help stays hidden for everyone.
        m_Header.ShowReports = m_SecPolicy.AllowRead

        m_Header.ShowHelp = False
        AddHandler m_Header.HelpClicked, AddressOf Me.cmdHelp_Click
        AddHandler m_Header.ReportClicked, AddressOf Me.Reports_Click

        m_Header.Dock = DockStyle.Fill
    End Sub


    Private Sub CheckDataSource()
        ' The data source is fetched once to test for Nothing and a second time to store it.
        If Not XMLProject.ActiveProject Is Nothing AndAlso
            Not XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource) Is Nothing Then
            m_datasource = XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource)

            If Not XMLDocument.XMLDoc.CurrentXMLDoc Is Nothing AndAlso
                Not XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc Is Nothing Then
                ' Passes the graph selection that already exists to this class's override, so it
                ' sees the state that was current before the control loaded.
                SelectedGraphElementsChanged(XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Hides help when the policy denies reading.
    ''' </summary>
    Private Sub ApplyRights()
        If Not Me.m_SecPolicy.AllowRead Then
            Me.m_Header.ShowHelp = False
        End If
    End Sub

    Private Sub InitializeControlState()
        Me.SuspendLayout()
        Me.ContainerFormMenu.Visible = False

        ' The hosting form's minimum is kept 10 pixels wider and 30 pixels taller than this
        ' control's own minimum.
        Me.ContainerForm.MinimumSize = New System.Drawing.Size(Me.MinimumSize.Width + 10, Me.MinimumSize.Height + 30)

        Dim myIcon As System.Drawing.Bitmap = My.Resources.PlugInIcon
        ' White pixels of the bitmap become transparent before it is turned into the form icon.
        myIcon.MakeTransparent(System.Drawing.Color.White)
        Me.ContainerForm.Icon = System.Drawing.Icon.FromHandle(myIcon.GetHicon)

        ' Stretches panMain from its current position to the right and bottom edges of the
        ' control.
        Me.panMain.Width = Me.Width - Me.panMain.Left
        Me.panMain.Height = Me.Height - Me.panMain.Top

        Me.ResumeLayout(True)
    End Sub

    Private Sub ContainerFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        RemoveHandler XMLProject.ActiveProjectChanged, AddressOf ActiveProjectChanged
    End Sub

    Private Sub ActiveProjectChanged(ByVal sender As Object, ByVal e As ISH.XMLStructure.ActiveProjectChangedEventArgs)
        Me.CheckDataSource()
    End Sub


    Private Sub LoadComboLiegenschaft()
        Try
            ' Only keys of exactly six characters are listed as properties; the left join on their
            ' first six characters keeps properties that have no row in t_liegenschaft.
            Dim squery As String = "select rkv_key, rkv_key + ' ' + wirtschaftskoerper as anzeige from fmsproject left join t_liegenschaft on left(fmsproject.rkv_key,6) = t_liegenschaft.liegid where  len(rkv_key) = 6 order by rkv_key"

            Dim dt As DataTable = m_datasource.RunQuery(squery)
            Me.cbLiegenschaft.DisplayMember = "anzeige"
            Me.cbLiegenschaft.ValueMember = "rkv_key"
            ' A placeholder row with key "-1" is put at index 0, so the combo starts with "Bitte
            ' wählen" and no real property is selected.
            Dim r As DataRow = dt.NewRow
            r.Item("rkv_key") = "-1"
            r.Item("anzeige") = "Bitte wählen"
            dt.Rows.InsertAt(r, 0)
            Me.cbLiegenschaft.DataSource = dt
            ' Selecting the placeholder makes the selection handler skip its query.
            cbLiegenschaft.SelectedValue = -1
        Catch ex As Exception
            MsgBox("Fehler beim Laden der Liegenschaften!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub cbLiegenschaft_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLiegenschaft.SelectedIndexChanged
        Try
            ' The placeholder "-1" stands for no selection, so no object query is run for it.
            If cbLiegenschaft.SelectedValue <> -1 Then
                ' Lists the ten-character keys that start with the chosen six-character property
                ' key; single quotes in the value are doubled so they stay inside the SQL literal.
                Dim SQuery As String = "select rkv_key from fmsproject where rkv_key like '" & Replace(CStr(cbLiegenschaft.SelectedValue), "'", "''") & "%' and len(rkv_key) = 10 order by rkv_key"
                Dim dt As DataTable = m_datasource.RunQuery(SQuery)
                If dt.Rows.Count = 0 Then
                    ' With no objects found the combo is only disabled, and its data source is
                    ' left as it was.
                    Me.cbObjekt.Enabled = False
                Else
                    Me.cbObjekt.Enabled = True
                    Me.cbObjekt.DisplayMember = "rkv_key"
                    Me.cbObjekt.ValueMember = "rkv_key"
                    Me.cbObjekt.DataSource = dt

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    Public Overrides Sub SelectedGraphElementsChanged(ByVal Elements As ISH.ISHCollections.ISHHashArrayList)

    End Sub

    Public Overrides Sub GraphDocChanged(ByVal GraphDoc As ISH.ISH2DEngine.ISHDocuments.ISHGDocument)

    End Sub

    Public Overrides Sub InitializeContainerForm()

    End Sub

    Public Overrides Function InitializePlugIn(ByVal GraphDoc As ISH.ISH2DEngine.ISHDocuments.ISHGDocument, ByVal CurrXMLDoc As ISH.XMLStructure.XMLDocument.XMLDoc) As Boolean

    End Function

    ''' <summary>
    ''' Always returns True, so the plug-in never blocks shutdown.
    ''' </summary>
    Public Overrides Function ShutDownPlugIn() As Boolean
        Return True
    End Function

    Public Overrides Sub XMLDocChanged(ByVal CurrXMLDoc As ISH.XMLStructure.XMLDocument.XMLDoc)

    End Sub

    ''' <summary>
    ''' Nothing until the first instance has been constructed.
    ''' </summary>
    Friend Shared ReadOnly Property PManager As PlugInManager
        Get
            Return m_PManager
        End Get
    End Property
    Private Sub Reports_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Skips removal for windows tagged "IGNORE", because CloseAllReportWindows closes them while
    ''' it is still enumerating m_ReportWindows.Values, and removing entries from the dictionary
    ''' during that loop would throw.
    ''' </summary>
    Private Sub ReportFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Try
            Dim rf As FReports = DirectCast(sender, FReports)
            Dim id As Guid = rf.ID
            If m_ReportWindows.ContainsKey(id) Then
                ' With an empty Tag the late-bound comparison treats Nothing as an empty string,
                ' so the entry is removed.
                If rf.Tag <> "IGNORE" Then m_ReportWindows.Remove(id)
            End If
        Catch ex As Exception
            'ignore
        End Try
    End Sub
    ''' <summary>
    ''' Tags each window before closing it, so ReportFormClosing leaves the dictionary alone, then
    ''' empties the dictionary in one step after the loop.
    ''' </summary>
    Private Sub CloseAllReportWindows()
        Try
            For Each r As FReports In m_ReportWindows.Values
                r.Tag = "IGNORE"
                r.Close()
                r.Dispose()
            Next
            m_ReportWindows.Clear()
        Catch ex As Exception
            ' ignore
        End Try
    End Sub

    Private Sub UpdateReportWindows()
        ' The first text is split at each comma into an array; the second is handed to every
        ' report window unchanged.
        Dim objList() As String = ISH.BLL.Common.ObjectKeyProvider.GetFloorIds_FromROOMs_SQLIn().Split(","c)
        Dim selList As String = ISH.BLL.Common.ObjectKeyProvider.GetRKVIds_FromCurrentSel_SQLIn("NETTOFLAECHE")

        For Each r As FReports In m_ReportWindows.Values
            r.SelectedObjects = selList
            r.ObjectList = objList
        Next
    End Sub

    Private Sub ArrangeReportWindows(sender As Object, e As EventArgs)
        ' The sender must be one of the report windows; its screen decides the area to tile.
        Dim scr As Screen = Screen.FromHandle(CType(sender, FReports).Handle)

        Dim width As Integer
        Dim idx As Integer

        ' Windows are tiled side by side at equal widths; for example, a working area 1800 pixels
        ' wide with three windows gives widths of 600 at x offsets 0, 600 and 1200.
        width = CInt(scr.WorkingArea.Width / m_ReportWindows.Count)
        idx = 0
        For Each r As Form In m_ReportWindows.Values
            ' A window must be in normal state before its location and size can take effect.
            r.WindowState = FormWindowState.Normal
            r.Location = New Point(scr.WorkingArea.Left + width * idx, scr.WorkingArea.Top)
            r.Size = New Size(width, scr.WorkingArea.Height)
            idx += 1
        Next

    End Sub

    Private Sub MinimizeWindows(sender As Object, e As EventArgs)
        For Each r As Form In m_ReportWindows.Values
            r.WindowState = FormWindowState.Minimized
        Next
    End Sub
    Private Sub RestoreWindows(sender As Object, e As EventArgs)
        For Each r As Form In m_ReportWindows.Values
            r.WindowState = FormWindowState.Normal
        Next
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs)

        MsgBox("Derzeit steht zu diesem Thema leider keine Hilfe bereit!", MsgBoxStyle.Information, "Hilfe...")

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        m_Errors.Clear()
        LogInfo("Beginne Energiekennzahlenreport. ", "Report", Nothing)

        ' Erstmal mit einer RKV Id für mehere Objekte testen

        For Each ObjectID As String In lstObjects.Items

            ' ExcelAusgabe reads lstObjects itself and takes no argument from this loop.
            Call ExcelAusgabe()
        Next

        LogInfo("Fertig.", "Report", Nothing)

        MsgBox("Bericht wurde abgeschlossen.", MsgBoxStyle.Information)

        lstInfo.Items.Clear()

        ' Each message becomes one list row: timestamped text, then its source, then the exception
        ' text when there is one. Errors are shaded light coral, warnings light yellow, and info
        ' rows keep the default colour.
        For Each msgItem As Msg In m_Errors
            Dim item As ListViewItem = lstInfo.Items.Add(msgItem.MsgWithTime)
            item.SubItems.Add(msgItem.Source)
            If Not msgItem.Ex Is Nothing Then
                item.SubItems.Add(msgItem.Ex.ToString)
            End If

            If msgItem.Type = Msg.MsgType.[Error] Then
                item.BackColor = Color.LightCoral
            ElseIf msgItem.Type = Msg.MsgType.Warning Then
                item.BackColor = Color.LightYellow
            End If
        Next

    End Sub

    Private Sub ExcelAusgabe()
        Try
            ' The first call only brings CheckForErrors' stored count up to date, so the check
            ' after OpenExcelApp reacts just to messages logged while opening Excel.
            CheckForErrors()

            If lstObjects.Items.Count = 0 Then
                LogWarn("Keine Objekte für die Ausgabe gewählt!", "ExcelAusgabe", Nothing)
                Return
            End If

            'Namensstring für SQL Abfage erzeugen
            Dim sRKVIDs As String = ""
            ' Builds an SQL IN list; for objects K1 and O'2 the result is 'K1','O''2', after the
            ' trailing comma is trimmed on the next step.
            For Each Objekt As String In lstObjects.Items
                sRKVIDs += "'" & Objekt.Replace("'", "''") & "',"
            Next

            sRKVIDs = sRKVIDs.TrimEnd(","c)

            Dim tp As String = Path.Combine(ISH.PlugInLib.PlugInManager.AppDataPath, "Templates\EKZ.xls")
            Me.OpenExcelApp(tp)
            ' Stops when opening Excel logged anything, such as a missing template; the Finally
            ' block still runs.
            If CheckForErrors() Then Return

            Dim sBestandspl_path As String = ""

            ' The plan folder comes from the object currently selected in cbObjekt. When that is
            ' empty or does not exist, the selected property's folder is used instead.
            sBestandspl_path = PlugInManager.QueryInformation(cbObjekt.SelectedValue, "FMS Baum", "objman")

            If sBestandspl_path = String.Empty OrElse Not System.IO.Directory.Exists(sBestandspl_path) Then

                ' Auswahl auf Liegenschaft
                sBestandspl_path = PlugInManager.QueryInformation(cbLiegenschaft.SelectedValue, "FMS Baum", "objman")

            End If


            sBestandspl_path += "\PLANARCHIV\BESTANDSPLAENE\"

            ' Only plan files with the .dwf extension directly in that folder are read.
            Dim DWFNames() As String = IO.Directory.GetFiles(sBestandspl_path.Replace("\", IO.Path.DirectorySeparatorChar), "*.dwf")

            Dim AllLines As List(Of ISHEkLine) = New List(Of ISHEkLine)
            For Each f As String In DWFNames
                ' A single plan that fails to load ends the whole output with an error entry, and
                ' nothing is written to the workbook.
                Dim planDoc As XMLDocument.XMLDoc = XMLDocument.XMLDoc.LoadFromXML(f, False, True, False)
                If planDoc Is Nothing Then
                    LogError("Fehler beim öffnen des Plans: " & f & ".", "ExcelAusgabe", Nothing)
                    Return
                End If
                ' The last three characters of the file name are the floor id; for example, a file
                ' named X_101.dwf gives "101". It must match the floor ids that
                ' WriteGebaeudeGrenzen derives from rkv_id.
                Dim IDGeschoss As String = Strings.Right(Path.GetFileNameWithoutExtension(f), 3)
                Dim Lines As List(Of ISHEkLine) = GetLinesByThemeRot(planDoc.GraphDoc.GraphObjects, sRKVIDs, IDGeschoss)

                If (Not Lines Is Nothing) AndAlso (Lines.Count > 0) Then
                    AllLines.AddRange(Lines)
                End If
            Next

            ' Missing segments only produce a warning; the worksheets are still written, with no
            ' facade or window rows.
            If AllLines.Count = 0 Then
                LogWarn("Keine Femstergrenzlinien gefunden! Eventuell sind in den Zeichnung Fehler vorhanden!", "Report", Nothing)
            End If

            ' The sheets are filled in this order, and all of them share the one open workbook.
            Call WriteGebaeudeGrenzen(AllLines, sRKVIDs)
            Call WriteFensterdaten(AllLines)

            Call Liegenschaftsinformation(sRKVIDs)
        Catch ex As Exception
            ' Exceptions that reach this point are shown in a message box and are not added to the
            ' log.
            MsgBox(ex.Message)
        Finally
            ' Excel is released on every way out, also after a plan that failed to load or an error.
            If Not (m_ExcelApp Is Nothing) Then Call CloseExcelApp(m_ExcelApp)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the floor rows and then one row per outline segment into the GG sheet. It addresses
    ''' cells as offsets from A1 through Cell(row, column).
    ''' </summary>
    Private Sub WriteGebaeudeGrenzen(AllLines As List(Of ISHEkLine), RKVIds As String)
        Dim Sheet As Object = Nothing
        Dim Cell As Object = Nothing
        Try
            Sheet = GetWorksheet(WS_Gebaeudegrenzen)
            Cell = Sheet.Range("A1")

            ' ReleaseComObject sets Sheet to Nothing through ByRef, so the release after the Try
            ' runs only when an exception came before this line. The range in Cell stays in use.
            ReleaseComObject(Sheet)
            Dim RowIdxExcel As Integer = 8

            Dim sql As String
            sql = "select replace(CASE WHEN charindex('GESCHOSSFLAECHE:',attributes) > 0 THEN substring(attributes," & vbTab & "charindex('GESCHOSSFLAECHE:',attributes)+16 ,charindex('\n', attributes , charindex('GESCHOSSFLAECHE:',attributes)+16) - (charindex('GESCHOSSFLAECHE:',attributes) + 16)) ELSE substring(attributes, charindex('FLAECHE:',attributes)+8 ,charindex('\n', attributes , charindex('FLAECHE:',attributes)+8) - (charindex('FLAECHE:',attributes) + 8))" & vbTab & "End ,'m2','') as GESCHOSSFLAECHE,"
            sql += "CASE charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0) WHEN 0 THEN '' ELSE  SUBSTRING(ATTRIBUTES, charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0)  + 23 , charindex('\n',ATTRIBUTES, charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0)  +23) -(charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0)  + 23))  END as GESCHOSSHOEHE,rkv_id,attributes"
            sql += ",fmsproject.name from t_items_area left join fmsproject on t_items_area.rkv_id = fmsproject.rkv_key" &
                " where gewerk_id = 61 and rkv_id like '" & cbLiegenschaft.SelectedValue & "%' order by rkv_id"

            ' Reads the text after "GESCHOSSFLAECHE:" (16 characters) up to the literal \n marker
            ' and strips "m2". When that label is absent it reads after "FLAECHE:" (8 characters)
            ' instead; the longer label is tested first because "FLAECHE:" also occurs inside it.
            ' The height is read after "MITTLERE_GESCHOSSHOEHE:" (23 characters), or comes back
            ' empty. For example, "GESCHOSSFLAECHE:250m2\n" gives 250.
            sql = "select " & vbCrLf
            sql += "replace(CASE WHEN charindex('GESCHOSSFLAECHE:',attributes) > 0 THEN " & vbCrLf
            sql += "substring(attributes, charindex('GESCHOSSFLAECHE:',attributes)+16 ," & vbCrLf
            sql += vbTab & vbTab & vbTab & vbTab & vbTab & "  charindex('\n', attributes , " & vbCrLf
            sql += vbTab & vbTab & vbTab & vbTab & vbTab & "  charindex('GESCHOSSFLAECHE:',attributes)+16) - " & vbCrLf
            sql += "(charindex('GESCHOSSFLAECHE:',attributes) + 16)) " & vbCrLf
            sql += "ELSE " & vbCrLf
            sql += "substring(attributes, charindex('FLAECHE:',attributes)+8 ," & vbCrLf
            sql += vbTab & vbTab & vbTab & vbTab & vbTab & "  charindex('\n', attributes , " & vbCrLf
            sql += vbTab & vbTab & vbTab & vbTab & vbTab & "  charindex('FLAECHE:',attributes)+8) - " & vbCrLf
            sql += "(charindex('FLAECHE:',attributes) + 8))" & vbTab & "End ,'m2','') as GESCHOSSFLAECHE," & vbCrLf
            sql += "CASE charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0) WHEN 0 THEN '' ELSE  " & vbCrLf
            sql += "SUBSTRING(ATTRIBUTES, charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0)  + 23 , " & vbCrLf
            sql += "charindex('\n',ATTRIBUTES, " & vbCrLf
            sql += "charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0)  +23) -" & vbCrLf
            sql += "(charindex('MITTLERE_GESCHOSSHOEHE:',ATTRIBUTES,0)  + 23))  END as GESCHOSSHOEHE," & vbCrLf
            sql += "rkv_id, attributes, fmsproject.name" & vbCrLf
            sql += "from t_items_area" & vbCrLf
            sql += "left join fmsproject on t_items_area.rkv_id = fmsproject.rkv_key " & vbCrLf

            ' Keeps only rows of gewerk 61 with no end date whose first ten key characters are
            ' among the chosen objects; ordering by rkv_id puts floors in ascending id order,
            ' which the running sums below rely on.
            sql += "where gewerk_id = 61 and end_date is null and Left(rkv_id,10) in (" & RKVIds & ")" & vbCrLf
            sql += "order by rkv_id"

            Dim dtGeschossBlock As DataTable = m_datasource.RunQuery(sql)

            ' Floor rows start at row 66.
            RowIdxExcel = 66

            ' Floor heights keyed by the three-character floor id; the first value per id is kept,
            ' and later duplicates only raise a warning.
            Dim dicGeschossHoehe As Dictionary(Of String, Double) = New Dictionary(Of String, Double)

            For RowDt As Integer = 0 To dtGeschossBlock.Rows.Count - 1
                'Write RxCy, "Geschoss", Geschossfläche, Geschosshöhe
                Dim r As DataRow = dtGeschossBlock.Rows(RowDt)

                Dim IDGeschoss As String = Strings.Right(r("rkv_id"), 3)

                ' Dots become commas so that IsNumeric and the implicit conversion to Double read
                ' the value with a comma decimal separator; for example, "3.20m" becomes "3,20".
                Dim GeschossflaecheS As String = r("Geschossflaeche").ToString().Replace(".", ",")
                Dim GeschosshoeheS As String = r("Geschosshoehe").ToString().ToLower().Replace(".", ",").Replace("m2", "").Replace("m", "")

                Dim GeschossflaecheD As Double
                Dim GeschosshoeheD As Double

                ' Locals declared without an initializer inside a VB loop keep their values from
                ' one pass to the next, so these three carry the previous floor's area and both
                ' running sums across rows.
                Dim GeschossflaecheDLast As Double
                Dim GeschossflaecheDSum As Double
                Dim GeschossflaecheDSumLast As Double

                If IsNumeric(GeschossflaecheS) AndAlso IsNumeric(GeschosshoeheS) Then
                    GeschossflaecheD = GeschossflaecheS
                    GeschosshoeheD = GeschosshoeheS

                    If Not dicGeschossHoehe.ContainsKey(Strings.Right(IDGeschoss, 3)) Then
                        dicGeschossHoehe.Add(Strings.Right(IDGeschoss, 3), GeschosshoeheD)
                    Else
                        LogWarn("Geschossblock kommt mehrfach vor - eventuell werden falsche Daten zur Berechnung der Höhe herangezogen!.", "GebauedeGrenzen", Nothing)
                    End If

                    ' Each floor adds the absolute change from the previous floor's area; the
                    ' first floor compares against 0 and so adds its full area.
                    Dim GeschossflaecheDC As Double = Math.Abs(GeschossflaecheD - GeschossflaecheDLast)

                    ' Trace: floors 099 = 180, 100 = 200 and 101 = 150 give the sum up to floor
                    ' 100 as 180 + 20 = 200 (written as KD) and the sum above it as 50 (written as
                    ' AD). A non-numeric floor id throws here and is logged by the outer Catch.
                    If CDbl(IDGeschoss) <= 100 Then
                        GeschossflaecheDSumLast += GeschossflaecheDC
                    Else
                        GeschossflaecheDSum += GeschossflaecheDC
                    End If

                    GeschossflaecheDLast = GeschossflaecheD

                    ' Geschossfläche Rechteck
                    Call WriteGGEntry(RowIdxExcel, Cell, GeschossflaecheD, GeschosshoeheD, r("Name").ToString())

                    ' Floor "100" gets two extra rows: its own area as GF, and the accumulated
                    ' change up to and including it as KD.
                    If IDGeschoss = "100" Then
                        ' Geschossfläche EG
                        Call WriteGGEntry(RowIdxExcel, Cell, GeschossflaecheD, GeschosshoeheD, "GF")
                        ' Kellerdecke
                        Call WriteGGEntry(RowIdxExcel, Cell, GeschossflaecheDSumLast, GeschosshoeheD, "KD")

                    End If

                    ' After the last floor row come OD, using that floor's area, and AD, using the
                    ' sum accumulated above floor 100; both use the last floor's height.
                    If RowDt = dtGeschossBlock.Rows.Count - 1 Then
                        ' Oberste Geschossdecke
                        Call WriteGGEntry(RowIdxExcel, Cell, GeschossflaecheD, GeschosshoeheD, "OD")
                        ' Dachfläche
                        Call WriteGGEntry(RowIdxExcel, Cell, GeschossflaecheDSum, GeschosshoeheD, "AD")
                    End If

                Else
                    LogError("Ein Wert im Geschossblock wurde nicht ordnungsgemäß eingetragen." & vbCrLf & "RKV Id: " & r("rkv_id").ToString, "Gebauedegrenzen", Nothing)
                    ' Exit Try leaves the whole block, so the remaining floors and every facade
                    ' row are skipped.
                    Exit Try
                End If
            Next

            For Each NEL As ISHEkLine In AllLines
                ' Compared case-insensitively, as is the window filter in WriteFensterdaten.
                If NEL.Type.ToLower() = AussengrenzeLayerName.ToLower() Then
                    If dicGeschossHoehe.ContainsKey(NEL.GeschossIDShort) Then
                        ' Facade rows take the segment length rounded to two decimals, a breadth
                        ' of 0, and the height of the floor named in the plan file.
                        WriteGGEntry(RowIdxExcel, Cell, Math.Round(NEL.WndLength, 2), dicGeschossHoehe(NEL.GeschossIDShort), 0, NEL.AngText)
                    Else
                        ' Only this segment is skipped; the loop continues with the next one.
                        LogError("Fassade ohne Geschosszugehörigkeit - Daten sind nicht konsistent, die Berechnung wird abgebrochen.", "GebauedeGrenzen", Nothing)
                    End If
                End If
            Next

        Catch ex As Exception
            LogError(ex.Message, "WriteGebaeudeDaten", ex)
        End Try

        ' Sheet is already Nothing when the release inside the Try succeeded, so this branch runs
        ' only when an exception came before that line.
        If (Not Sheet Is Nothing) Then
            ReleaseComObject(Sheet)
        End If

        If Not Cell Is Nothing Then
            ReleaseComObject(Cell)
        End If

    End Sub

    ''' <summary>
    ''' Turns an area into a square with that area; for example, 144 becomes a 12 by 12 entry.
    ''' </summary>
    Private Sub WriteGGEntry(ByRef ExcelRowIdx As Integer, ByRef Cell As Object, Flaeche As Double, Hoehe As Double, Bez As String)
        WriteGGEntry(ExcelRowIdx, Cell, Math.Sqrt(Flaeche), Math.Sqrt(Flaeche), Hoehe, Bez)
    End Sub

    ''' <summary>
    ''' Fills columns A to G of one row and advances the caller's row counter by reference, so
    ''' successive calls write consecutive rows.
    ''' </summary>
    Private Sub WriteGGEntry(ByRef ExcelRowIdx As Integer, ByRef Cell As Object, Laenge As Double, Breite As Double, Hoehe As Double, Bez As String)
        'Spalte A, Bez
        Cell(ExcelRowIdx, 1) = Bez

        'Spalte E, Länge
        Cell(ExcelRowIdx, 5) = Laenge

        'Spalte F, Breite
        Cell(ExcelRowIdx, 6) = Breite

        'Spalte B, Anzahl
        Cell(ExcelRowIdx, 2) = 1

        'Spalte C
        Cell(ExcelRowIdx, 3) = 1

        'Spalte D
        Cell(ExcelRowIdx, 4) = 1

        'Spalte G, Höhe
        Cell(ExcelRowIdx, 7) = Hoehe

        ExcelRowIdx += 1

    End Sub


    ''' <summary>
    ''' Groups window segments by orientation and by the WEITE and HOEHE attributes of their source
    ''' element. The distinct "height,width" keys, sorted, become numbered standard window types
    ''' from row 5, and each grouping then gets a row from 17 that refers to its type number.
    ''' </summary>
    Private Sub WriteFensterdaten(AllLines As List(Of ISHEkLine))
        Try
            Dim Cell = GetWorksheet(WS_Fensterdaten).Range("A1")
            Dim RowIdxExcel As Integer = 5
            ' The filter on "fensterflaeche" is case-insensitive, and each grouping also keeps the
            ' summed segment length and its member segments.
            Dim ListAsGrouping = From line In AllLines
                                 Where line.Type.ToLower() = "fensterflaeche"
                                 Group By Ausrichtung = line.AngText,
                                          Weite = line.SourceElement.AttachedObjects.ThemeFieldValColl("WEITE"),
                                          Hoehe = line.SourceElement.AttachedObjects.ThemeFieldValColl("HOEHE")
                                 Into Group
                                 Select Weite, Hoehe, HoeheWeite = Hoehe & "," & Weite, Ausrichtung,
                                        SummeLaenge = Group.Sum(Function(line) line.WndLength), Linien = Group

            Dim queryView As ListCollectionView

            If ListAsGrouping IsNot Nothing Then
                queryView = New ListCollectionView(ListAsGrouping.ToArray())

                queryView.GroupDescriptions.Add(New PropertyGroupDescription("HoeheWeite"))
                ' The sort compares the keys as text, so "100,80" comes before "90,60".
                queryView.SortDescriptions.Add(New SortDescription("HoeheWeite", ListSortDirection.Ascending))

                ' Ausgabe Gruppendefinitionen
                For Each group As CollectionViewGroup In queryView.Groups
                    Cell(RowIdxExcel, 2) = "Standardfenster (" & group.Name & ")"
                    RowIdxExcel += 1
                Next

                ' Ausgabe Fenster

                RowIdxExcel = 17
                For Each row In ListAsGrouping
                    If IsNumeric(row.Weite) AndAlso IsNumeric(row.Hoehe) Then

                        Dim HoeheWeiteIdx As String = row.HoeheWeite

                        ' Finds the view group whose key equals this grouping's key; its position
                        ' in the sorted view gives the standard window type number.
                        Dim g = From item As CollectionViewGroup In queryView.Groups
                                Where item.Name = HoeheWeiteIdx
                                Select item

                        Dim Idx As Integer = queryView.Groups.IndexOf(g.ToArray()(0))

                        ' Type numbers start at 1, matching the order of the rows written from row
                        ' 5.
                        Idx += 1

                        ' Both sizes are divided by 100; for example, a WEITE of 120 is written as
                        ' 1.2.
                        Dim Breite As Double = row.Weite / 100
                        Dim Hoehe As Double = row.Hoehe / 100

                        Cell(RowIdxExcel, 2) = row.Linien.Count()
                        Cell(RowIdxExcel, 3) = Idx
                        Cell(RowIdxExcel, 4) = 1
                        ' The orientation text is prefixed with "F" so it matches the codes of
                        ' FentsterAusrichtungVonEKLineText.
                        Cell(RowIdxExcel, 5) = FentsterAusrichtungVonEKLineText("F" & row.Ausrichtung)
                        Cell(RowIdxExcel, 6) = 1
                        Cell(RowIdxExcel, 7) = 1
                        Cell(RowIdxExcel, 9) = Breite
                        Cell(RowIdxExcel, 10) = Hoehe

                        RowIdxExcel += 1

                    Else
                        LogError("Fensterangaben sind nicht korrekt oder schlüssig! (" & row.HoeheWeite & ")", "Fensterdaten", Nothing)
                        ' The first grouping with a non-numeric width or height stops output of
                        ' all remaining window rows.
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception
            LogError(ex.Message, "Fensterdaten", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes street, place, postcode and owner of the property into B10 to B13 of the EA-NWG
    ''' sheet.
    ''' </summary>
    Private Sub Liegenschaftsinformation(RKVIds As String)

        Try
            Dim Cell = GetWorksheet(WS_Endblatt).Range("A1")
            'RKVIds aus dem SQLIn Statement extrahieren und ersten Eintrag für die Straßen und andere Informationsabfrage verwenden
            Dim FirstRKVId As String = RKVIds.Split(","c)(0).Replace("'", "")

            ' The first six characters of the first object key select the property; with the list
            ' 'K1','K2' the first key is K1.
            Dim sql As String = "select * from t_liegenschaft " &
                                "where liegid =" & Strings.Left(FirstRKVId, 6)

            Dim row As DataRow = m_datasource.GetFirstRow(sql)


            Cell(10, 2) = row("strasse")
            Cell(11, 2) = row("ort")
            Cell(12, 2) = row("plz")
            Cell(13, 2) = row("eigentuemer")
        Catch ex As Exception
            LogError(ex.Message, "Liegenschaftsinformation", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Maps orientation codes to a number from 0 to 5, with mirror-image directions sharing a
    ''' value: N is 5, NO and NW are 4, O and W are 3, SO and SW are 2, S is 1, and any other text
    ''' is 0. For example, "SW" arrives as "FSW" and gives 2.
    ''' </summary>
    Private Function FentsterAusrichtungVonEKLineText(Text As String) As Integer
        Select Case Text
            Case "FN"
                Return 5
            Case "FNO"
                Return 4
            Case "FO"
                Return 3
            Case "FSO"
                Return 2
            Case "FS"
                Return 1

            Case "FSW"
                Return 2
            Case "FW"
                Return 3
            Case "FNW"
                Return 4
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Writes one cell and turns a failure into a log entry instead of an exception.
    ''' </summary>
    Private Sub WriteCell(Cell As Object, RowIdx As Integer, ColIdx As Integer, Value As Object)
        Try
            Cell(RowIdx, ColIdx) = Value
        Catch ex As Exception
            LogError(ex.Message, "WriteCell", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when Excel is not open or the sheet is missing; callers then fail on .Range
    ''' and log the error in their own Catch blocks.
    ''' </summary>
    Private Function GetWorksheet(Name As String) As Object
        Try
            If Not (m_ExcelApp Is Nothing) Then
                Return m_ExcelApp.Worksheets(Name)
            Else
                LogError("Es wurde versucht ein Arbeitsblatt zu öffnen obwohl die Excel Applikation bereits geschlossen wurden!", "GetWorkbook", Nothing)
            End If
        Catch ex As Exception
            LogError(ex.Message, "Name", ex)
        End Try
        Return Nothing
    End Function

    Private Sub OpenExcelApp(Template As String)
        Try

            If File.Exists(Template) Then
                ' Excel is made visible and the template file itself is opened; m_ExcelApp stays
                ' set even when opening the workbook fails.
                m_ExcelApp = CreateObject("Excel.Application")
                m_ExcelApp.Visible = True
                m_ExcelApp.Workbooks.Open(Template)
            Else
                LogError("Excelvorlage konnte nicht gefunden werden! (" & Template & ")", "GetExcelApp", Nothing)
            End If
        Catch ex As Exception
            LogError(ex.Message, "GetExcelApp", ex)
        End Try

    End Sub
    Private Sub ReleaseComObject(ByRef ComObject As Object)
        Try
            ' Releases this process's reference to the object, and because the parameter is ByRef
            ' the caller's variable is cleared. The forced collection and wait then let runtime
            ' wrappers that are no longer referenced be finalized right away.
            Runtime.InteropServices.Marshal.ReleaseComObject(ComObject)
            ComObject = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            LogError(ex.Message, "CloseWorkbook", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Releases only this process's reference, and Excel itself keeps running and visible. Callers
    ''' pass m_ExcelApp as App, so afterwards it is Nothing and later GetWorksheet calls log an
    ''' error.
    ''' </summary>
    Private Sub CloseExcelApp(ByRef App As Object)
        Try
            If Not (m_ExcelApp Is Nothing) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(App)
                App = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Else
                LogWarn("Excel wurde bereits geschlossen oder konnte nicht geöffnet werden!", "CloseExcelApp", Nothing)
            End If
        Catch ex As Exception
            LogWarn(ex.Message, "CloseExcelApp", ex)
        End Try

    End Sub

    ''' <summary>
    ''' All three helpers only append to m_Errors; nothing is shown until Button1_Click lists the
    ''' entries.
    ''' </summary>
    Private Sub LogError(Msg As String, Source As String, Ex As Exception)
        m_Errors.Add(New EKZMain_old.Msg(EKZMain_old.Msg.MsgType.[Error], Msg, Source, Ex))
    End Sub

    Private Sub LogWarn(Msg As String, Source As String, Ex As Exception)

        m_Errors.Add(New EKZMain_old.Msg(EKZMain_old.Msg.MsgType.Warning, Msg, Source, Ex))
    End Sub

    Private Sub LogInfo(Msg As String, Source As String, Ex As Exception)
        m_Errors.Add(New EKZMain_old.Msg(EKZMain_old.Msg.MsgType.Info, Msg, Source, Ex))
    End Sub

    Private Function CheckForErrors() As Boolean
        ' A Static local keeps its value between calls on the same instance.
        Static LastCount As Integer = 0
        ' True when any message of any severity was logged since the previous call; for example, a
        ' stored count of 3 against 4 entries returns True and stores 4.
        Dim ret As Boolean = LastCount <> m_Errors.Count
        LastCount = m_Errors.Count

        Return ret
    End Function

    ''' <summary>
    ''' Splits polylines of the chosen objects into single segments, each measured against the
    ''' plan's outline.
    ''' </summary>
    Private Function GetLinesByThemeRot(GrObjs As ISH.ISHCollections.ISHHashArrayList, RKVIds As String, GesIdShort As String) As List(Of ISHEkLine)
        Dim lEklines As List(Of ISHEkLine) = New List(Of ISHEkLine)

        Dim aussengrenzenPoints As ISH.ISHGeometrics.ISHPoint() = Nothing

        For Each item As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In GrObjs
            ' The first object on the outline layer supplies the reference points and must be a
            ' polyline, or the cast throws. Without such an object the result is an empty list.
            If item.Layer.Name.ToLower() = AussengrenzeLayerName.ToLower() Then
                aussengrenzenPoints = DirectCast(item, ISH.ISH2DEngine.ISHGraphObjects.ISHGPolyLine).Points
                Exit For
            End If
        Next

        If Not aussengrenzenPoints Is Nothing Then
            For Each item As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In GrObjs
                Dim LayerName As String = item.LayerName.ToLower()
                Dim Rkv_id_short As String = ""
                ' Only the first ten characters of an object key are matched against the quoted
                ' key list.
                If item.RKVId <> String.Empty AndAlso item.RKVId.Length >= 10 Then
                    Rkv_id_short = item.RKVId.Substring(0, 10)
                End If

                If (RKVIds.Contains(Rkv_id_short)) Then
                    If Not TypeOf (item) Is ISH.ISH2DEngine.ISHGraphObjects.ISHGLinie Then
                        If TypeOf (item) Is ISH.ISH2DEngine.ISHGraphObjects.ISHGPolyLine Then
                            If (LayerName = AussengrenzeLayerName.ToLower() OrElse LayerName = "fensterflaeche") Then
                                Dim item2 As ISHGPolyLine = item

                                ' For n points this makes n - 1 segments, and the last one joins
                                ' point n - 2 back to point 0. With five points the end indices
                                ' are 1, 2, 3 and 0, so the final point is never used as an
                                ' endpoint.
                                For i As Integer = 0 To item2.Points.Length - 2

                                    Dim eKLine As ISHEkLine =
                                    New ISHEkLine(item2.Points(i),
                                                  item2.Points((i + 1) Mod (item2.Points.Length - 1)),
                                                  item2.LayerName,
                                                  aussengrenzenPoints,
                                                  item,
                                                  0.001)

                                    ' Each segment is tagged with the floor id taken from the plan
                                    ' file name, which WriteGebaeudeGrenzen uses to look up the
                                    ' height.
                                    eKLine.GeschossIDShort = GesIdShort

                                    ' Segments with no positive WndLength are dropped.
                                    If eKLine.WndLength > 0 Then lEklines.Add(eKLine)
                                Next

                            End If
                        End If
                    End If
                End If
            Next
        End If

        Return lEklines
    End Function

    ''' <summary>
    ''' Locks the property combo after each add, so every listed object belongs to one property.
    ''' </summary>
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        If Not (m_listObjekt.Contains(CStr(cbObjekt.SelectedValue))) Then
            lstObjects.Items.Add(cbObjekt.SelectedValue)
            m_listObjekt.Add(CStr(cbObjekt.SelectedValue))
        Else
            MsgBox("Eintrag bereits vorhanden. ", MsgBoxStyle.Information)
        End If

        cbLiegenschaft.Enabled = False

    End Sub

    Private Sub cmdDel_Click(sender As Object, e As EventArgs) Handles cmdDel.Click

        If Not (lstObjects.SelectedIndex = -1) Then
            m_listObjekt.Remove(CStr(lstObjects.SelectedItem))
            lstObjects.Items.RemoveAt(lstObjects.SelectedIndex)
        End If

        ' The property can be changed again only once the list is empty.
        Me.cbLiegenschaft.Enabled = lstObjects.Items.Count = 0

    End Sub

    Private Sub lstObjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstObjects.SelectedIndexChanged
        Me.cmdDel.Enabled = Not (lstObjects.SelectedIndex = -1)
    End Sub

    Private Sub chkInfo_CheckedChanged(sender As Object, e As EventArgs) Handles chkInfo.CheckedChanged
        ' The info panel collapses when the checkbox is cleared.
        SplitContainer1.Panel2Collapsed = Not chkInfo.Checked
    End Sub

End Class
