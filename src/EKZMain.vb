' Provides a plug-in panel that lets users attach a construction year and build-up ("Aufbau") to
' window elements in the current plan and evaluate the windows and doors of one property. On load
' it resolves the data source, builds the header, fills the build-up list and registers an
' ElementInfoProvider. It also reloads the document-management count. Selection changes drive the
' edit panel, and the assign and delete buttons rewrite rows in t_ekz_fensterzusatz, then
' republish data and refresh the statistics. An evaluation needs a prior property check that fills
' m_Drawings. cmdRunCalc then matches window and door outlines to outer-border polylines, and
' ExtendData, PublishData, PresentData and WriteData process the resulting Geometry dataset in
' that order.
Imports ISH.PlugInLib.PlugInLib
Imports ISH.XMLStructure
Imports ISH.XMLStructure.XMLDocument
Imports ISH.XMLStructure.XMLDocument.XMLEntities
Imports ISH.XMLStructure.XMLProject
Imports ISH
Imports ISH.PlugInLib
Imports System.Text
Imports ISH.BLL
Imports GarlaRen.Geometry
Imports System.IO

''' <summary>
''' The security key "EKZ" is the same text as ProvidedName, which the constructor uses to resolve
''' the inherited policy and which tags every published information.
''' </summary>
<PlugInInfo("Energiekennzahlen", False, "Energiekennzahlen", False, "", True)> <SecurityInfo(New String() {"EKZ"})>
Public Class EKZMain
    Inherits AbstractPlugInUC

    ''' <summary>
    ''' Set only by CheckDataSource, and only when the active project has the data source named in
    ''' My.Settings.DataSource; every query in this class and the registered provider go through it.
    ''' </summary>
    Private m_datasource As ISHDataSource
    Private m_SecPolicy As LROOESecurityPolicy
    Private m_Header As ucHeader
    ''' <summary>
    ''' Created in RegisterProvider with the data source current at that moment; PublishWindowData
    ''' pushes the current plan through it.
    ''' </summary>
    Private m_Provider As IElementsDataProvider
    ''' <summary>
    ''' Filled by CheckVitals.CheckLieg during the property check; cmdRunCalc refuses to run while
    ''' it is empty and walks these documents in order.
    ''' </summary>
    Private m_Drawings As New List(Of XMLDoc)     ' Liste der zu bearbeitenden Pläne.
    ''' <summary>
    ''' Shared, so every instance of the panel sees the manager assigned last, both in the
    ''' constructor and again on load; PManager exposes it to other types.
    ''' </summary>
    Private Shared m_PManager As PlugInManager ' eine Referenz auf den Pluginmanager
    Public Const ProvidedName As String = "EKZ"
    ''' <summary>
    ''' Elements with FeGewerkId are counted, assigned and labelled "Fenster"; elements with
    ''' TuerGewerkId are labelled "Türe" and take part only in the evaluation, not in assignment.
    ''' </summary>
    Friend Const FeGewerkId As Integer = 46
    Friend Const TuerGewerkId As Integer = 47

    ' Objectcache für rechenoperationen (wegen der Tatsache, das sich innerhalb einer Liegenschaft, viele abfragen auf die selben Daten beziehe)
    ' Die daten werden im Cache gehalten und bei möglicher wiederverwendung geliefert.
    Private m_QRRData As Dictionary(Of String, DataRow) ' Zuordnungstabelle für RKV_ID auf Numm / RaumBuch / Belegung
    ''' <summary>
    ''' Both caches are keyed by RKV_ID and keep the first row read for a key; cmdRunCalc resets
    ''' them before and after every run, so they only live for one evaluation.
    ''' </summary>
    Private m_EKZFenster As Dictionary(Of String, DataRow)  ' Zuordnungstabelle für RKV_ID auf Baujahr und Aufbau
    ''' <summary>
    ''' Category and wid used both for counting documents in t_doc_ext and for creating and opening
    ''' the document module.
    ''' </summary>
    Private m_docCatID As Integer = 1200
    Private m_DocWID As Integer = 1
    ''' <summary>
    ''' Holds the property id with quotes stripped, set by LoadDokumentenverwaltung and reused when
    ''' opening the document module.
    ''' </summary>
    Private m_RKVID As String = ""

    ''' <summary>
    ''' The security policy is resolved once here; later checks in LoadHeader read this cached
    ''' policy.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.m_SecPolicy = LROOESecurityProvider.GetInheritedSecPolicy(ProvidedName)
        m_PManager = PlugInManager
    End Sub

    ''' <summary>
    ''' The order matters: CheckDataSource must set m_datasource before FillAufbauten,
    ''' RegisterProvider and LoadDokumentenverwaltung, which all query it or hand it on.
    ''' </summary>
    Public Sub LIGMan_OnLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeControlState()
        m_PManager = PlugInManager

        ' The static ActiveProjectChanged subscription below is removed again in
        ' ContainerFormClosing, when the hosting form closes.
        AddHandler CType(Me, IPlugIn).ContainerForm.FormClosing, AddressOf ContainerFormClosing
        AddHandler XMLProject.ActiveProjectChanged, AddressOf ActiveProjectChanged
        ' alle möglicherweise relevanten Handler registrieren
        TabControl1.TabPages.Remove(TabPage1)
        ' Also replays the current graph selection, so the edit panel reflects what was selected
        ' before the plug-in opened.
        CheckDataSource()
        LoadHeader()
        FillAufbauten()
        RegisterProvider()
        LoadDokumentenverwaltung()
    End Sub

#Region "Passive Init"

    ''' <summary>
    ''' The header is docked into panTop; the second ShowReports assignment leaves reports hidden
    ''' whatever the read right is, and the help button is routed to cmdHelp_Click.
    ''' </summary>
    Private Sub LoadHeader()
        m_Header = New ucHeader()
        panTop.Controls.Add(m_Header)
        m_Header.Title = "Energiekennzahlen"
        m_Header.ShowReports = m_SecPolicy.AllowRead
        m_Header.ShowHelp = True
        m_Header.ShowReports = False
        AddHandler m_Header.HelpClicked, AddressOf cmdHelp_Click
        m_Header.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' If no matching data source is found, m_datasource keeps its previous value instead of being
    ''' cleared.
    ''' </summary>
    Private Sub CheckDataSource()
        If XMLProject.ActiveProject IsNot Nothing AndAlso XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource) IsNot Nothing Then
            m_datasource = XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource)
            If XMLDoc.CurrentXMLDoc IsNot Nothing AndAlso XMLDoc.CurrentXMLDoc.GraphDoc IsNot Nothing Then
                SelectedGraphElementsChanged(XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the help button depends on the read right here.
    ''' </summary>
    Private Sub ApplyRights()
        If Not m_SecPolicy.AllowRead Then
            m_Header.ShowHelp = False
        End If
    End Sub
    ''' <summary>
    ''' Initialisiert den Zustand des Plugins
    ''' </summary>
    Private Sub InitializeControlState()
        ' Layout is suspended while the host form is adjusted; the extra 10 and 30 pixels on the
        ' minimum size leave room for the form frame around the control's own minimum.
        Me.SuspendLayout()
        Me.ContainerFormMenu.Visible = False
        Me.ContainerForm.MinimumSize = New System.Drawing.Size(Me.MinimumSize.Width + 10, Me.MinimumSize.Height + 30)
        Dim iconBitmap As Bitmap = My.Resources.PlugInIcon
        ' White pixels of the resource bitmap become transparent before the bitmap is turned into
        ' the window icon.
        iconBitmap.MakeTransparent(Color.White)
        Me.ContainerForm.Icon = Icon.FromHandle(iconBitmap.GetHicon())
        Me.ResumeLayout(True)

    End Sub
    ''' <summary>
    ''' The event is static on XMLProject, so without this removal a closed panel would keep
    ''' reacting to project changes.
    ''' </summary>
    Private Sub ContainerFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        RemoveHandler XMLProject.ActiveProjectChanged, AddressOf ActiveProjectChanged
    End Sub
    Private Sub ActiveProjectChanged(ByVal sender As Object, ByVal e As ActiveProjectChangedEventArgs)
        CheckDataSource()
    End Sub
    ''' <summary>
    ''' Providers are keyed by name, so reopening the plug-in overwrites the earlier entry instead
    ''' of failing on a duplicate key in Add.
    ''' </summary>
    Private Sub RegisterProvider()
        ' Elementinfoprovider, abrunden, Provider registieren
        m_Provider = New Energiekennzhlen.ElementInfoProvider(PlugInManager, m_datasource)

        If PlugInManager.ElementsDataProviders.ContainsKey(m_Provider.Name) Then
            PlugInManager.ElementsDataProviders(m_Provider.Name) = m_Provider
        Else
            PlugInManager.ElementsDataProviders.Add(m_Provider.Name, m_Provider)
        End If
    End Sub
#End Region
#Region "Overrides"
    Public Overrides Sub GraphDocChanged(ByVal GraphDoc As ISH.ISH2DEngine.ISHDocuments.ISHGDocument)
    End Sub

    ''' <summary>
    ''' Diese Methode erzeugt die Steuerelemente des PlugIn.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeContainerForm()

    End Sub

    ''' <summary>
    ''' Diese Methode wird beim Start des PlugIn automatisch aufgerufen. Hier sollen
    ''' alle Initialisierungsarbeiten erledigt werden. Somit wird das PlugIn einsatzbereit.
    ''' </summary>
    ''' <param name="GraphDoc">Das aktuell geoffnete Grafikdokument</param>
    ''' <returns>Gibt zurück ob das PlugIn Initialisiert werden konnte</returns>
    ''' <remarks></remarks>
    Public Overrides Function InitializePlugIn(ByVal GraphDoc As ISH.ISH2DEngine.ISHDocuments.ISHGDocument, ByVal CurrXMLDoc As ISH.XMLStructure.XMLDocument.XMLDoc) As Boolean


    End Function


    ''' <summary>
    ''' Diese Methode wird beim Beenden des PlugIn aufgerufen. Hier können alle Aktionen
    ''' vorgenommen werden um das PlugIn sicher zu beenden.
    ''' </summary>
    ''' <returns>Gibt zurück ob das PlugIn beendet werden kann</returns>
    ''' <remarks></remarks>
    Public Overrides Function ShutDownPlugIn() As Boolean
        ' Shutdown is never vetoed.
        Return True
    End Function

    ''' <summary>
    ''' Diese Methode wird immer aufgerufen, wenn in Grafikdokument oder die XMLDatei
    ''' gewechselt wird.
    ''' </summary>
    ''' <param name="CurrXMLDoc">Das aktive XML Dokument</param>
    ''' <remarks></remarks>
    Public Overrides Sub XMLDocChanged(ByVal CurrXMLDoc As ISH.XMLStructure.XMLDocument.XMLDoc)
        ' Refreshes the document count, the window statistics and the published window data, in
        ' that order, whenever the document changes.
        LoadDokumentenverwaltung()
        CalcWindowStats()
        PublishWindowData()

    End Sub


    ''' <summary>
    ''' Forwards the host's selection to the edit-panel logic.
    ''' </summary>
    Public Overrides Sub SelectedGraphElementsChanged(ByVal Elements As ISH.ISHCollections.ISHHashArrayList)
        SelectElementChanged(Elements)
    End Sub

#End Region
    Friend Shared ReadOnly Property PManager() As PlugInManager
        Get
            Return m_PManager
        End Get
    End Property
    ''' <summary>
    ''' berechnet die Zahlen der Fenster (und evtuell Türen) die sich in der momentanten liegenschaft befinden
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcWindowStats()
        Try
            ' Returns the property ids already formatted for an SQL IN list; an empty string means
            ' the plan carries no property information.
            Dim liegids As String = BLL.Common.ObjectKeyProvider.GetLiegIds_FromROOMs_SQLIn
            If liegids <> String.Empty Then
                Dim sql As String = "select" & vbCrLf
                ' The first six characters of rkv_id identify the property, so each subquery
                ' counts every row whose prefix is in the list; the second counts windows that
                ' already have an assignment.
                sql = sql & "( select count(*) from qrr_fenster where left(rkv_id,6) in (@liegids) ) as CurrentWindows," & vbCrLf
                sql = sql & "( select count(*) from T_EKZ_FENSTERZUSATZ where left(rkv_id,6) in (@liegids) ) as AttWindows" & vbCrLf
                ' The id list is substituted as text into the placeholder before the query runs.
                Dim dt As DataTable = m_datasource.RunQuery(sql.Replace("@liegids", liegids))
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    lblLiegInfo.Text = "Anzahl der Fenster in dieser Liegenschaft: " & dt.Rows(0).Item("CurrentWindows")
                    lblLiegInfo.Text &= ". Davon zugewiesen: " & dt.Rows(0).Item("AttWindows")
                    lblGesInfo.Text = ""
                Else
                    lblGesInfo.Text = "keine Fensterinformation in aktueller Liegenschafts vorhanden!"
                    lblLiegInfo.Text = ""
                End If
                ' jetzt die Fenster im aktuellen Plan
                Dim WindowCount As Integer = 0

                If (XMLDoc.CurrentXMLDoc IsNot Nothing) AndAlso (XMLDoc.CurrentXMLDoc.GraphDoc IsNot Nothing) Then
                    ' Counts every window element in the whole current plan, not just the
                    ' selection, so the plan total can differ from the property total above.
                    For Each gb As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects
                        If gb.GewerkID = Me.FeGewerkId Then WindowCount += 1
                    Next
                End If
                lblGesInfo.Text = "Es befinden sich " & WindowCount & " Fenster in diesem Plan."
            Else
                lblGesInfo.Text = "keine Liegenschaftsinformationen im aktuellen Plan gefunden!"
                lblLiegInfo.Text = ""
            End If
        Catch ex As Exception
            ' Errors are shown in the two labels instead of a dialog, so a failing statistic does
            ' not interrupt the caller.
            lblLiegInfo.Text = "Fehler beim rechnen der Fensterstatistik!"
            lblGesInfo.Text = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Füllt die Dropdownliste der vorhandenen Fensteraufbauten
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillAufbauten()
        ' Rebinding DataSource resets the combo text, so the typed value is saved first and
        ' restored afterwards; any error leaves the list as it was.
        Try
            Dim s As String = cmbAufbau.Text
            ' GROUP BY yields each distinct build-up once, sorted, including those that were just
            ' inserted.
            Dim dt As DataTable = m_datasource.RunQuery("SELECT aufbau from t_ekz_fensterzusatz group by aufbau order by aufbau")
            cmbAufbau.DataSource = dt
            cmbAufbau.DisplayMember = "aufbau"
            cmbAufbau.Text = s
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' kümmert sich um die Anzeige und Danteneditierung bei veränderter selektion der Elemente im Projekt
    ''' </summary>
    ''' <param name="Elements"></param>
    ''' <remarks></remarks>
    Private Sub SelectElementChanged(Elements As ISH.ISHCollections.ISHHashArrayList)
        ' hier sammeln wir die Elemente die uns interessieren
        Dim SqlInList As String = IdsFromSelection(Elements)

        ' An empty list means no window element is selected, so the edit controls are disabled and
        ' cleared.
        If SqlInList <> String.Empty Then
            cmdZuweisungLoe.Enabled = True
            cmdZuweisen.Enabled = True
            panWndData.Enabled = True
            ' einlesen der daten aus der datenbank
            Dim dt As DataTable = m_datasource.RunQuery("select distinct baujahr,aufbau from t_ekz_fensterzusatz where rkv_id in (@rkvids)".Replace("@rkvids", SqlInList))
            If dt.Rows.Count = 1 Then
                lblVarInfo.Visible = False
                txtBaujahr.Text = dt.Rows(0).Item("baujahr").ToString
                cmbAufbau.Text = dt.Rows(0).Item("aufbau").ToString
            Else
                If dt.Rows.Count > 0 Then
                    lblVarInfo.Visible = True
                End If
            End If
            ' Counts the quoted ids, for example "'A','B'" gives 2.
            lblSelectedInfo.Text = "Gewählte Fenster: " & (SqlInList.Split(","c).Length)
        Else
            cmdZuweisungLoe.Enabled = False
            cmdZuweisen.Enabled = False
            panWndData.Enabled = False
            cmbAufbau.Text = ""
            txtBaujahr.Text = ""
            lblSelectedInfo.Text = "Gewählte Fenster: 0"
        End If
    End Sub
    ''' <summary>
    ''' liefert die ID's der selektierten Elemente als sql in string oder empty
    ''' </summary>
    ''' <param name="Elements"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IdsFromSelection(ByVal Elements As ISH.ISHCollections.ISHHashArrayList) As String
        ' hier sammeln wir die Elemente die uns interessieren
        Dim ids As List(Of String) = QuotedIdsFromSelection(Elements)

        ' Joins the quoted ids into one IN list, for example 'A','B'; an empty selection gives
        ' String.Empty, which callers test.
        If ids.Count > 0 Then
            Return String.Join(",", ids)
        Else
            Return String.Empty
        End If
    End Function

    Private Function QuotedIdsFromSelection(ByVal Elements As ISH.ISHCollections.ISHHashArrayList) As List(Of String)
        ' Only window elements are kept; doors are never assigned.
        Dim wnds = From gb As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In Elements Where gb.GewerkID = FeGewerkId
        Dim ids As New List(Of String)
        For Each wnd In wnds
            ' Apostrophes are doubled before quoting, so O'1 becomes 'O''1' and stays a single SQL
            ' literal.
            ids.Add("'" & Replace(wnd.RKVId, "'", "''") & "'")
        Next
        Return ids
    End Function

    ''' <summary>
    ''' Without a current document nothing is published.
    ''' </summary>
    Private Sub PublishWindowData()
        If XMLDoc.CurrentXMLDoc IsNot Nothing Then
            m_Provider.PublishAll(XMLDoc.CurrentXMLDoc)
        End If
    End Sub
    ''' <summary>
    ''' löscht die Zuweisungsdaten für die aktuell (im Projekt) markierten fenster
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdZuweisungLoe_Click(sender As System.Object, e As System.EventArgs) Handles cmdZuweisungLoe.Click
        Try
            ' Reads the live selection again rather than a cached list; the button is only enabled
            ' when that selection contains windows.
            Dim SqlInList As String = IdsFromSelection(XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects)

            ' After the delete, the build-up list is refilled, because a build-up may no longer
            ' exist; the data is then republished, the colouring refreshed and the statistics
            ' recalculated.
            m_datasource.ExcecuteNonQuery("delete from t_ekz_fensterzusatz where rkv_id in (@rkvids)".Replace("@rkvids", SqlInList))
            FillAufbauten()
            ' kontext färbung aurüfen
            PublishWindowData()
            ' An "Eigenschaftenfärbung" information with no element and no payload makes the
            ' property colouring refresh.
            PlugInManager.PublishInformation("Eigenschaftenfärbung", ProvidedName, Nothing, Nothing)
            CalcWindowStats()
        Catch ex As Exception
            MsgBox("Fehler beim Löschen der Zuweisung!" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdZuweisen_Click(sender As System.Object, e As System.EventArgs) Handles cmdZuweisen.Click
        Try
            ' Both the delete filter and the insert loop use the same quoted ids, so exactly the
            ' selected windows are replaced.
            Dim ids As List(Of String) = QuotedIdsFromSelection(XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects)
            Dim SqlInList As String = String.Join(",", ids)
            ' The Baujahr is converted before the delete, so a non-numeric one keeps the stored data.
            Dim sqlValues As String = "," & If(txtBaujahr.Text = String.Empty, "NULL", CStr(CLng(txtBaujahr.Text))) & ",'" & cmbAufbau.Text.Replace("'", "''") & "')"
            ' bestehende daten löschen
            m_datasource.ExcecuteNonQuery("delete from t_ekz_fensterzusatz where rkv_id in (@rkvids)".Replace("@rkvids", SqlInList))
            ' insert aller 

            For Each wnd In ids
                ' Each statement reads, for example, values ('X',1975,'Holz') once the quoted id
                ' and the shared tail are joined.
                m_datasource.ExcecuteNonQuery("insert into t_ekz_fensterzusatz (rkv_id,baujahr,aufbau) values (" & wnd & sqlValues)
            Next
            FillAufbauten()
            ' kontext färbung aurüfen
            PublishWindowData()
            PlugInManager.PublishInformation("Eigenschaftenfärbung", ProvidedName, Nothing, Nothing)
            CalcWindowStats()
        Catch ex As Exception
            MsgBox("Fehler beim Zuweisen der Fensterdaten!" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub cmdCheckCurrentLieg_Click(sender As System.Object, e As System.EventArgs) Handles cmdCheckCurrentLieg.Click
        Try
            ' The check needs exactly one property; no id or several ids only show the information
            ' message.
            Dim liegids As String() = BLL.Common.ObjectKeyProvider.GetLiegIds_FromROOMs_Arr
            If liegids IsNot Nothing AndAlso liegids.Length = 1 Then
                Dim info As String = ""
                ' Cleared first so that a new check does not add to the documents of an earlier
                ' one.
                m_Drawings.Clear()
                Dim path As String = Nothing
                ' With chkCurrentPlan set, the current plan's path is passed to CheckLieg;
                ' otherwise Nothing is passed.
                If chkCurrentPlan.Checked Then path = XMLDoc.CurrentXMLDoc.XMLPath
                ' The text shown next and the documents cmdRunCalc later walks both come from this
                ' call.
                CheckVitals.CheckLieg(liegids(0), m_datasource, info, m_Drawings, chkIgnoreSomePlanErrors.Checked, path)
                txtLiegInfo.Text = info
            Else
                MsgBox("Es wurden keine Liegenschaftsinformationen gefunden!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Liegenschaft prüfen...")
            End If

        Catch ex As Exception
            MsgBox("Fehler beim starten der Prüfung!" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdRunCalc_Click(sender As System.Object, e As System.EventArgs) Handles cmdRunCalc.Click
        ' alle relevanten objekte sammeln ausschließen, zuordnen

        Try
            ' erzeuge Dataset für RückgabeWerte
            Dim geo As New Geometry

            ' numTol is in centimetres (0 to 20, step 0.25, default 4). Dividing by 100 gives, for
            ' example, 4 → 0.04 for ISHEkLine.
            Dim toll As Double = Convert.ToDouble(numTol.Value) / 100.0R
            ' Values above the default of 4 only cause a warning; the run still continues.
            If numTol.Value > 4 Then
                MsgBox("Achtung Sie haben die Berechnungen mit einem erhöhten Toleranzwert gestartet!" & vbCrLf & "Die Ergebnisse sind möglicherweise nicht korrekt!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End If
            ' Objectcache initialisieren, da wir die selektierten Objekte benötigen, mussen wir die Rechenoperationen online tätigen
            m_QRRData = Nothing
            m_EKZFenster = Nothing
            ' Without a prior property check there is nothing to evaluate.
            If m_Drawings Is Nothing OrElse m_Drawings.Count = 0 Then
                MsgBox("Bitte zuerst die Liegenschaft prüfen um die Daten für die Auswertung zu sammeln!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            ' holen der aktuellen Dokumente und Verarbeitung der beteiligten gb zu einem edk
            For Each doc In m_Drawings
                Dim aussengrenzen As New List(Of ISH.ISH2DEngine.ISHGraphObjects.ISHGPolyLine)
                Dim waende As New List(Of ISH.ISH2DEngine.ISHGraphObjects.ISHGPolyLine)
                ' A missing document aborts the whole run.
                If doc Is Nothing Then
                    MsgBox("Ein Dokument hat keinen Wert - Berechnung wird abgebrochen!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                    Exit Sub
                End If
                If doc.GraphDoc Is Nothing Then
                    ' Dokument wurde noch nicht geöffnet
                    If MsgBox("Ein Dokument (" + doc.XMLPath + ") hat keine Grafikelemente! Berechnung kann ev. Fehlerhaft sein!" & vbCrLf & "Wollen Sie fortfahren?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.No Then
                        Continue For
                    Else
                        Exit Sub
                    End If
                End If
                ' sammeln der Aussengrenzen und wandlinien
                For Each gbase As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In doc.GraphDoc.GraphObjects
                    ' Layers are matched by prefix with Like, so suffixed variants of the border
                    ' and wall layers are collected too.
                    If gbase.AcadLayer <> String.Empty Then
                        If gbase.AcadLayer Like Declarations.Aussengrenze + "*" Then
                            ' The list is typed as ISHGPolyLine, so an element on a border layer
                            ' that is not a polyline raises an exception, which ends the run in
                            ' the outer Catch.
                            aussengrenzen.Add(gbase)
                        ElseIf gbase.AcadLayer Like Declarations.WandLine + "*" _
                       OrElse gbase.AcadLayer Like Declarations.WandPoly + "*" Then
                            waende.Add(gbase)
                        End If
                    End If
                Next
                ' Segmentzuordung extrahieren damit wir die zugehörigkeit der fenster nachvollziehen können
                Dim ekzLineColl As New Dictionary(Of String, List(Of ISHEkLine))
                For Each aussen As ISH.ISH2DEngine.ISHGraphObjects.ISHGPolyLine In aussengrenzen
                    ' anlegen der Zuordungstabelle
                    Dim ul As New List(Of ISHEkLine)
                    ' Borders are keyed by element name; a second border with the same name makes
                    ' Add throw and ends the run.
                    ekzLineColl.Add(aussen.Name, ul)
                    ' The category is the layer suffix, so a layer Aussengrenze_X gives X, while
                    ' the bare Aussengrenze layer stays unchanged and is then blanked below.
                    Dim border As String = aussen.AcadLayer.Replace(Declarations.Aussengrenze + "_", "")
                    ' ev. Aussengrenze als Leerstring und somit als nicht zugeordnet behandeln.
                    If border = Declarations.Aussengrenze Then
                        border = ""
                    End If
                    ' rekursion auf Wandlines/Wandpolygon
                    For Each wnd As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In doc.GraphDoc.GraphObjects
                        ' Only windows and doors with an RKVId of at least 14 characters are
                        ' matched, because the storey part is cut from those characters.
                        If (wnd.GewerkID = Me.FeGewerkId OrElse wnd.GewerkID = Me.TuerGewerkId) AndAlso wnd.RKVId <> String.Empty AndAlso wnd.RKVId.Length >= 14 Then
                            ' A window or door that is not a polyline raises an exception here,
                            ' which ends the run.
                            Dim wndGB As ISH.ISH2DEngine.ISHGraphObjects.ISHGPolyLine = wnd
                            ' schauen, das sollte poly sein. das heißt eine line minimum
                            Dim currPoints() As ISH.ISHGeometrics.ISHPoint = wndGB.Points
                            ' If the first and last point differ, a copy with the first point
                            ' appended closes the outline, so A,B,C becomes A,B,C,A and yields the
                            ' segments AB, BC and CA.
                            If wndGB.Points(0).X <> wndGB.Points(wndGB.Points.Length - 1).X OrElse wndGB.Points(0).Y <> wndGB.Points(wndGB.Points.Length - 1).Y Then
                                ' umkopieren auf die haltung jeweils offen (oder bei Fenstern die bei gleichem index von beiden stimmen
                                ReDim currPoints(wndGB.Points.Length) ' eins mehr
                                Array.Copy(wndGB.Points, currPoints, wndGB.Points.Length)
                                currPoints(currPoints.Length - 1) = currPoints(0)
                            End If

                            ' A closed outline with n points gives n-1 segments, for example 4
                            ' points give indices 0 to 2.
                            For indx As Integer = 0 To currPoints.Length - 2
                                ' für poly wird für jede Einzelline die nähere Stelle gesucht und in der collektion / objecthash gesichert
                                Dim p1 As ISH.ISHGeometrics.ISHPoint = currPoints(indx)
                                Dim p2 As ISH.ISHGeometrics.ISHPoint = currPoints(indx + 1)

                                ' liegt innerhalb der Toleranz - gefunden-> zuordnen
                                If wndGB.LayerName Is Nothing Then wndGB.LayerName = ""
                                ' ISHEkLine relates the segment to the border's points within the
                                ' tolerance; a WndLength above 0.3 counts as a match.
                                Dim line As New ISHEkLine(p1, p2, wndGB.LayerName, aussen.Points, wnd, toll)
                                If line.WndLength > 0.3 Then
                                    ' The storey part is the last three of the first 14
                                    ' characters, for example ABCDEFGHIJKLMNOP gives LMN.
                                    line.GeschossIDShort = Strings.Right(wndGB.RKVId.Substring(0, 14), 3)
                                    line.BorderCategory = border
                                    ' The first matching segment ends the segment loop, so a
                                    ' window contributes at most one line per border but can
                                    ' appear under several borders.
                                    ul.Add(line)
                                    ' gefunden -> nächstes Fenster
                                    Exit For
                                End If
                            Next
                        ElseIf wnd.GewerkID = Me.FeGewerkId Then
                            ' Windows with a missing or short id are reported, while doors with
                            ' such ids are skipped silently.
                            If wnd.RKVId = String.Empty OrElse wnd.RKVId.Length < 14 Then
                                MsgBox("Fenster hat keine, oder eine ungültige RKVId! (" & wnd.Name & ")" & vbCrLf & doc.XMLPath, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                            End If
                        End If
                    Next
                Next
                ' Lines are converted into Windows rows only when the source element carries an
                ' attached ISHGraphNode with theme field values.
                For Each ul As List(Of ISHEkLine) In ekzLineColl.Values
                    ' element zu datensatz konvertieren
                    For Each line As ISHEkLine In ul
                        ' vom Element wieder holen
                        If line.SourceElement IsNot Nothing AndAlso line.SourceElement.AttachedObjects IsNot Nothing AndAlso CType(line.SourceElement.AttachedObjects, ISHGraphNode).ThemeFieldValColl IsNot Nothing Then
                            ' The width comes from WEITE for windows and from BREITE for doors;
                            ' any other type keeps "0".
                            Dim WE As String = "0"
                            If line.SourceElement.GewerkID = Me.FeGewerkId Then
                                WE = CType(line.SourceElement.AttachedObjects, ISHGraphNode).ThemeFieldValColl.Item("WEITE")
                            ElseIf line.SourceElement.GewerkID = Me.TuerGewerkId Then
                                WE = CType(line.SourceElement.AttachedObjects, ISHGraphNode).ThemeFieldValColl.Item("BREITE")
                            End If
                            Dim HO As String = CType(line.SourceElement.AttachedObjects, ISHGraphNode).ThemeFieldValColl.Item("HOEHE")
                            Dim RaumID As String = CType(line.SourceElement.AttachedObjects, ISHGraphNode).ThemeFieldValColl.Item("ZU_RAUM_INNEN")
                            Dim Typ As String = "UB"
                            If line.SourceElement.GewerkID = Me.FeGewerkId Then
                                Typ = "Fenster"
                            ElseIf line.SourceElement.GewerkID = Me.TuerGewerkId Then
                                Typ = "Türe"
                            End If
                            ' Values are added by position and must follow the Windows column
                            ' order that the CSV header in WriteData repeats; the empty slots
                            ' receive Baujahr, Aufbau and the room data in ExtendData.
                            geo.Windows.Rows.Add(New Object() {line.SourceElement.RKVId, line.Angle, line.AngText, WE, HO, "", "", line.BorderCategory, RaumID, "", "", "", line.SourceElement.GewerkID, Typ})
                        End If
                    Next
                Next
            Next
            ' Each stage shows its own message and returns False; the thrown exception only stops
            ' the later stages and is swallowed by the empty inner Catch.
            Try
                If Not ExtendData(geo) Then
                    Throw New Exception("Auswertung abgebrochen.")
                End If
                If Not PublishData(geo) Then
                    Throw New Exception("Auswertung abgebrochen.")
                End If
                If Not PresentData(geo) Then
                    Throw New Exception("Auswertung abgebrochen.")
                End If
                ' umwandlung in anderes Dataset (bereits geschehen!)
                ' speicherung Data
                If Not chkOnlyCheck.Checked Then
                    WriteData(geo)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox("Fehler bei der Berechnung!" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try
        ' Reached after success, failure and early exits from the inner Try, so the caches never
        ' outlive a run.
        m_QRRData = Nothing
        m_EKZFenster = Nothing
    End Sub


    Private Sub LoadDokumentenverwaltung()
        Try
            ' The SQL-IN string is reused with its quotes removed, for example '123456' becomes
            ' 123456.
            m_RKVID = BLL.Common.ObjectKeyProvider.GetLiegIds_FromROOMs_SQLIn.Replace("'", "")
            Dim sql As String = "select wid from t_doc_ext where categoryID=" & m_docCatID & " and wid=" & m_DocWID & " and rkv_id='" & m_RKVID & "'"
            Dim dt As DataTable = m_datasource.RunQuery(sql)
            ' The link label shows how many matching document rows exist for this property.
            lblDokument.Text = "Dokumentenverwaltung (" & dt.Rows.Count & ")"
        Catch ex As Exception
            MsgBox("Fehler beim Dokumentenverwaltung " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the room and window columns of each row from two dictionaries that are loaded once per
    ''' run.
    ''' </summary>
    Private Function ExtendData(ByRef ds As Geometry) As Boolean
        Try
            ' Bei erstmaligem aufruf einer berechnung - alle abfragen machen (nicht parallel)
            ' Daten erweitern
            If ds.Windows IsNot Nothing AndAlso ds.Windows.Rows.Count > 0 Then
                ' The property prefix is taken from the first row only; rows of another prefix
                ' find no cache entries and keep their blanks.
                Dim liegId As String = Strings.Left(CType(ds.Windows.Rows(0).Item("RKVID"), String), 6)
                ' QRR
                If m_QRRData Is Nothing Then
                    m_QRRData = New Dictionary(Of String, DataRow)
                    ' The prefix is escaped before it is put into the literal.
                    For Each qrr As DataRow In m_datasource.RunQuery("SELECT * FROM QRR_RAUM WHERE Left(RKV_ID,6)='" & Replace(liegId, "'", "''") & "'").Rows
                        ' A duplicate RKV_ID keeps the row that was read first.
                        If Not m_QRRData.ContainsKey(qrr.Item("RKV_ID")) Then
                            m_QRRData.Add(qrr.Item("RKV_ID"), qrr)
                        End If
                    Next
                End If
                ' Fenster
                If m_EKZFenster Is Nothing Then
                    m_EKZFenster = New Dictionary(Of String, DataRow)
                    For Each wnd As DataRow In m_datasource.RunQuery("SELECT * FROM T_EKZ_FENSTERZUSATZ WHERE Left(RKV_ID,6)='" & Replace(liegId, "'", "''") & "'").Rows
                        If Not m_EKZFenster.ContainsKey(wnd.Item("RKV_ID")) Then
                            m_EKZFenster.Add(wnd.Item("RKV_ID"), wnd)
                        End If
                    Next
                End If


                For Each win As Geometry.WindowsRow In ds.Windows
                    ' Room data is looked up by the room id from ZU_RAUM_INNEN, and window data by
                    ' the element's own id; misses keep the empty strings from cmdRunCalc.
                    If m_QRRData.ContainsKey(win.RkvIdRoom) Then
                        win.TSNR = m_QRRData(win.RkvIdRoom).Item("TUERSNR")
                        win.RBNR = m_QRRData(win.RkvIdRoom).Item("RAUMBUCHNUMMER")
                        win.RoomType = m_QRRData(win.RkvIdRoom).Item("NUTZUNG")
                    End If
                    If m_EKZFenster.ContainsKey(win.RkvId) Then
                        win.Vintage = m_EKZFenster(win.RkvId).Item("BAUJAHR").ToString()
                        win.Design = m_EKZFenster(win.RkvId).Item("AUFBAU")
                    End If
                Next
                ' Marks the filled rows as unchanged before the rows are published.
                ds.AcceptChanges()
            End If
            ' An empty table also counts as success, so the later stages still run.
            Return True
        Catch ex As Exception
            MsgBox("Fehler beim erwitern der Geometriedaten um Rauminformationen und Fensterspez." & vbCrLf & ex.Message, MsgBoxStyle.Critical)

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Schreiben der Berechnungsergebnisse in eine datei
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <remarks></remarks>
    Private Function WriteData(ByVal ds As Geometry) As Boolean

        ' Datenexport in eine csv datei
        Try
            Dim sfile As SaveFileDialog = New SaveFileDialog()
            sfile.Filter = "Datendatei |*.csv"
            ' Suggests Fenster.csv in the user's documents folder.
            sfile.FileName = IO.Path.Combine(Utilites.Info.MyDocuments, "Fenster.csv")
            If sfile.ShowDialog() = DialogResult.OK Then
                ' exectuion
                Dim sb As StringBuilder = New StringBuilder()
                ' The header lists the Windows columns in the same order in which ItemArray
                ' returns them.
                sb.AppendLine("RkvId;Winkel;Winkel Text;Länge;Höhe;Baujahr;Bauart;Kategorie;RkvId Raum;Tuerschildnummer;Raumbuchnummer;Nutzung;GewerkID;GewerkLB")
                For Each wnd As Geometry.WindowsRow In ds.Windows
                    ' Zahlenformatierung deutsch machen
                    wnd.Item("Angle") = Format(CType(wnd.Item("angle"), Double), "N2")
                    sb.AppendLine(Join(wnd.ItemArray, ";"))
                Next
                If File.Exists(sfile.FileName) Then
                    File.Delete(sfile.FileName)
                End If
                ' Encoding.UTF8 writes a byte-order mark ahead of the text.
                IO.File.WriteAllText(sfile.FileName, sb.ToString(), System.Text.Encoding.UTF8)
                If MsgBox("Wollen Sie die Auswetung öffnen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Opens the file with the program associated with .csv.
                    System.Diagnostics.Process.Start(sfile.FileName)
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler beim schreiben der Auswertung!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Function

    Private Function PublishData(ByVal ds As Geometry) As Boolean
        ' übertragen der IFrame informationen auf die entsprechenden Elemente im Plan
        Try
            ' Only the current plan's windows and doors receive properties, even when the run
            ' covered several documents.
            For Each gb As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects
                If gb.GewerkID = Me.FeGewerkId OrElse gb.GewerkID = Me.TuerGewerkId Then
                    ' A missing id is treated as an empty string and apostrophes are doubled for
                    ' the Select filter; when several rows match, the first one is used.
                    Dim rws As DataRow() = ds.Windows.Select("RKVID='" & If(gb.RKVId, "").Replace("'", "''") & "'")
                    Dim props As New Dictionary(Of String, PropertyValue)
                    ' Defaults mark elements without a result: "**ND**" for angle and category,
                    ' "Nein" for evaluated, empty strings for the room data.
                    Dim Winkel As String = "**ND**", WinkelTxt As String = "**ND**", Kategorie As String = "**ND**", Ausgewertet As String = "Nein", TSNR As String = "", RBNR As String = "", Nutz As String = ""

                    If rws IsNot Nothing AndAlso rws.Length > 0 Then
                        Winkel = rws(0).Item("Angle")
                        WinkelTxt = rws(0).Item("Angle_Text")
                        Kategorie = rws(0).Item("Category")
                        Ausgewertet = "Ja"
                        TSNR = rws(0).Item("TSNR")
                        RBNR = rws(0).Item("RBNR")
                        Nutz = rws(0).Item("RoomType")
                    End If
                    Dim prop As New PropertyValue("EKZAngle", Winkel, "Geografischer Winkel", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)
                    prop = New PropertyValue("EKZAngText", WinkelTxt, "Geografischer Winkel Text", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)
                    prop = New PropertyValue("EKZCat", Kategorie, "Aussengrenze Kategorie", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)
                    prop = New PropertyValue("EKZAusgew", Ausgewertet, "Ausgewertet", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)
                    ' Erweiterungen 
                    prop = New PropertyValue("EKZTSNR", TSNR, "Türschildnummer", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)
                    prop = New PropertyValue("EKZRBNR", RBNR, "Raumbuchnummer", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)
                    prop = New PropertyValue("EKZNutz", Nutz, "Nutzung", "Energiekennzahlen", "", GetType(String).FullName)
                    props.Add(prop.Name, prop)

                    ' Seven string properties are published for each element under its RKVId to
                    ' the data collector.
                    m_PManager.PublishInformation("GarlaRen.LROOEDataCollector", ProvidedName, gb.RKVId, props)

                End If
            Next
            ' One colouring refresh after all elements avoids a refresh per element.
            PlugInManager.PublishInformation("Eigenschaftenfärbung", ProvidedName, Nothing, Nothing)
            Return True
        Catch ex As Exception
            MsgBox("Fehler beim Publizieren der Daten für Auswertungen!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)

        End Try
        Return False
    End Function

    Private Function PresentData(ByVal ds As Geometry) As Boolean
        ' Datenaufbereitung und Anzeige auswertung
        Try
            ' Groups rows by type, category and angle text, ordered, so rows of the same category
            ' lie next to each other for the subtotals below.
            Dim qEins = From dr In ds.Windows
                        Group By dr.GewerkLB, dr.Category, dr.Angle_Text Into Group
                        Select gewerklb = GewerkLB, Category, AngText = Angle_Text, Wnds = Group
                        Order By gewerklb, Category, AngText

            Dim dsView As New DataTable
            dsView.Columns.Add("Typ", GetType(String))
            dsView.Columns.Add("Kategorie", GetType(String))
            dsView.Columns.Add("Himmelsrichtung", GetType(String))
            dsView.Columns.Add("Fläche", GetType(String))
            dsView.Columns.Add("Anzahl", GetType(String))

            Dim lastCategory As String = ""
            Dim lastGewerkLB As String = ""
            Dim first As Boolean = True
            Dim flaechegesamt As Double = 0.0
            Dim anzahlgesamt As Double = 0.0
            For Each group In qEins
                If Not first Then
                    ' A subtotal row is inserted whenever the type or category changes; for
                    ' example the groups A/N, A/S and B/N give A/N, A/S, A Gesamt, B/N and B
                    ' Gesamt.
                    If group.Category <> lastCategory OrElse group.gewerklb <> lastGewerkLB Then
                        ' bei jedem neuen start einfügen
                        dsView.Rows.Add(New Object() {"", lastCategory, " Gesamt:", flaechegesamt, anzahlgesamt})
                        flaechegesamt = 0.0
                        anzahlgesamt = 0.0
                    End If
                End If
                Dim flaeche As Double = 0.0

                For Each win As Geometry.WindowsRow In group.Wnds
                    ' Rows with a non-numeric width or height add no area but still count towards
                    ' Anzahl.
                    If IsNumeric(win.Length) AndAlso IsNumeric(win.Height) Then
                        ' The product is divided by 10000, for example 120 by 150 gives 1.8.
                        flaeche += win.Length * win.Height / 10000.0
                    End If
                Next
                flaechegesamt += flaeche
                anzahlgesamt += group.Wnds.Count

                dsView.Rows.Add(New Object() {group.gewerklb, group.Category, group.AngText, flaeche, group.Wnds.Count})
                lastCategory = group.Category
                lastGewerkLB = group.gewerklb
                first = False
            Next
            ' Closes the last category; with no groups this still adds a row with zero totals.
            dsView.Rows.Add(New Object() {"", lastCategory, " Gesamt:", flaechegesamt, anzahlgesamt})

            dgWindows.DataSource = dsView
            Return True
        Catch ex As Exception
            MsgBox("Fehler bei der Summenbildung und Auswertung!" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Every cell is aligned bottom right and Fläche is shown with two decimals; formatting errors
    ''' are ignored.
    ''' </summary>
    Private Sub dgWindows_CellFormatting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgWindows.CellFormatting
        Try
            e.CellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            If dgWindows.Columns(e.ColumnIndex).Name = "Fläche" Then
                e.Value = FormatNumber(e.Value, 2, , ,)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the category and the Word entry exist, then opens the module writable if either
    ''' the project-dependent or the general policy allows writing.
    ''' </summary>
    Private Sub lblDokument_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDokument.LinkClicked
        Try
            ' anlegen kat und worddokument
            BLL.FMDocuments.CreateCategory(m_datasource, m_docCatID, ProvidedName, "Energiekennzahlen", ProvidedName)
            ' anlegen doc (nicht notwendig)
            BLL.FMDocuments.CreateWord(m_datasource, m_docCatID, m_DocWID, "Energiekennzahlen")
            ' Rechte prüfen
            Dim policy As LROOESecurityPolicy = LROOESecurityProvider.GetInheritedSecPolicyProjectDependend(ProvidedName, m_RKVID)
            Dim policyEKZ As LROOESecurityPolicy = LROOESecurityProvider.GetInheritedSecPolicy(ProvidedName)
            ' Modul starten (evtl. Rechteüberprufung????
            Dim D As New BLL.LROOE.FDoc(m_datasource, m_PManager, m_docCatID, m_DocWID, m_RKVID, policy.AllowWrite Or policyEKZ.AllowWrite)


            ' Server settings come from PropertyService and fall back to the given defaults when
            ' they are not configured.
            D.DocServerPath = ISH.PropertyService.Get(Of String)("RKVView.Documents.DocServerPath", "L:\RKVView_Dokumente")
            D.DocServerVerifyPath = ISH.PropertyService.Get(Of String)("RKVView.Documents.DocServerVerifyPath", "L:\RKVView_Dokumente\Verify")
            D.DocServerTimeOut = ISH.PropertyService.Get(Of Integer)("RKVView.Documents.Timeout", 120)
            D.DocServerUse = ISH.PropertyService.Get(Of Boolean)("RKVView.Documents.UseDocServer", True)
            D.ShowDialog()
            D.Dispose()
            ' Refreshes the count after the dialog closes, since documents may have been added or
            ' removed.
            LoadDokumentenverwaltung()
        Catch ex As Exception
            MsgBox("Fehler beim Öffnen der Dokumentenverwaltung. " & ex.Message)
        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs)
        ' Opens the plug-in's topic in the compiled help file through the manager.
        PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/EKZ.chm::/EKZ.htm#EKZUeberschrift")
    End Sub
End Class
