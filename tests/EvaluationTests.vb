Imports GarlaRen
Imports ISH.XMLStructure.XMLDocument
Imports Xunit

''' <summary>
''' Covers the evaluation window: checking a property's plans, running the calculation, and the
''' grid, publications and CSV file that result; each test uses its own Session.
''' </summary>
Public Class EvaluationTests
    ''' <summary>
    ''' Window id on plan 10000100010100, the key its publications are stored under.
    ''' </summary>
    Private Const F001 As String = "10000100010100F001"

    Private Shared Function Grid(s As Session) As String()
        ' Each row of the dgWindows table joined with "|", so a whole grid compares as an array of
        ' strings.
        Return (From r As DataRow In CType(s.Find(Of DataGridView)("dgWindows").DataSource, DataTable).Rows Select String.Join("|", r.ItemArray)).ToArray()
    End Function

    Private Shared Function Published(s As Session, rkvId As String) As String()
        ' Each publication for the element as "target: name = value", in the order PublishedFor
        ' returns them.
        Return (From p In s.Host.Manager.PublishedFor(rkvId) Select p.Key & ": " & p.Value.Name & " = " & p.Value.Value).ToArray()
    End Function

    <Fact>
    Public Sub CheckCollectsTheCurrentPlanOrEveryPlanOfTheProperty()
        Using s As New Session()
            Dim info As TextBox = s.Find(Of TextBox)("txtLiegInfo")
            ' By default only the current plan is checked; 3 of its 6 windows lack EKZ data, which
            ' is reported but still leaves the plan for the evaluation.
            s.Click("cmdCheckCurrentLieg")
            Assert.Equal("Plan 10000100010100.dwf" & vbCrLf & "  Aussengrenzen: 1, Fenster: 6, Türen: 1" & vbCrLf &
                         "Fenster ohne EKZ-Daten: 3 von 6" & vbCrLf & "1 Plan/Pläne für die Auswertung.", info.Text)

            ' With the box cleared every plan of the property is checked; the site plan has no
            ' outline, but with errors ignored both floor plans remain, giving 3 + 4 = 7 of 6 + 5
            ' = 11 windows without data.
            s.Find(Of CheckBox)("chkCurrentPlan").Checked = False
            s.Click("cmdCheckCurrentLieg")
            Assert.Contains("Plan 1000010001_LAGEPLAN.dwf" & vbCrLf & "  Aussengrenzen: 0, Fenster: 0, Türen: 0" & vbCrLf & "  Fehler: Keine Aussengrenze gefunden.", info.Text)
            Assert.Contains("Plan 10000100010101.dwf" & vbCrLf & "  Aussengrenzen: 2, Fenster: 5, Türen: 0" & vbCrLf & "Fenster", info.Text)
            Assert.EndsWith("Fenster ohne EKZ-Daten: 7 von 11" & vbCrLf & "2 Plan/Pläne für die Auswertung.", info.Text)

            ' Once plan errors are no longer ignored, the one faulty plan stops everything and no
            ' plan is collected.
            s.Find(Of CheckBox)("chkIgnoreSomePlanErrors").Checked = False
            s.Click("cmdCheckCurrentLieg")
            Assert.EndsWith("1 Plan/Pläne fehlerhaft - es wird nichts ausgewertet." & vbCrLf & "0 Plan/Pläne für die Auswertung.", info.Text)

            ' On the site plan the check finds no property information and only answers with a
            ' dialog.
            s.Host.SwitchPlan(Session.Plan("1000010001_LAGEPLAN"))
            s.Click("cmdCheckCurrentLieg")
            Assert.Equal({"Es wurden keine Liegenschaftsinformationen gefunden!"}, s.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub EvaluationShowsAreasPublishesAndWritesTheCsv()
        ' A fresh temporary folder serves as MyDocuments, so the CSV written by the run lands
        ' where this test reads it.
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ekz-" & Guid.NewGuid().ToString("N"))).FullName
        ISH.Utilites.Info.MyDocuments = folder
        Using s As New Session()
            Dim targets As New List(Of String)
            ' Records the target of every publication so the last one can be checked after the
            ' run.
            AddHandler s.Host.Manager.InformationPublished, Sub(target, key) targets.Add(target)
            ' Questions starting with "Wollen Sie" are answered No; any other dialog, such as the
            ' save dialog, is accepted through its AcceptButton.
            s.Answer = Function(f, text)
                           If text.StartsWith("Wollen Sie") Then Return DialogResult.No
                           f.AcceptButton.PerformClick()
                           Return DialogResult.None
                       End Function
            s.Click("cmdCheckCurrentLieg")
            s.Find(Of CheckBox)("chkOnlyCheck").Checked = False
            s.Click("cmdRunCalc")

            ' Each row gives kind, category, facade direction, summed area and count, followed by
            ' a total per kind and category: 3,6 + 1,2 + 1,8 + 1,2 = 7,8 over 2 + 1 + 1 + 1 = 5
            ' windows.
            Assert.Equal({"Fenster|BEHEIZT|N|3,6|2", "Fenster|BEHEIZT|O|1,2|1", "Fenster|BEHEIZT|S|1,8|1", "Fenster|BEHEIZT|W|1,2|1", "|BEHEIZT| Gesamt:|7,8|5",
                          "Türe|BEHEIZT|S|2,1|1", "|BEHEIZT| Gesamt:|2,1|1"}, Grid(s))
            Dim collector As String = "GarlaRen.LROOEDataCollector: "
            ' The first window publishes exactly these nine properties to the collector, in this
            ' order.
            Assert.Equal({"EKZFeAufbau = Isolierglas Holz", "EKZFeBaujahr = 1985", "EKZAngle = 0", "EKZAngText = N", "EKZCat = BEHEIZT", "EKZAusgew = Ja",
                          "EKZTSNR = E.01", "EKZRBNR = RB-001", "EKZNutz = Büro"}.Select(Function(p) collector & p), Published(s, F001))
            ' F006 is published too, but marked as not evaluated and with direction **ND**.
            Assert.Contains(collector & "EKZAusgew = Nein", Published(s, "10000100010100F006"))
            Assert.Contains(collector & "EKZAngText = **ND**", Published(s, "10000100010100F006"))
            ' The run ends with a publication to Eigenschaftenfärbung, after those for the
            ' elements.
            Assert.Equal("Eigenschaftenfärbung", targets.Last())

            Dim csv As String() = IO.File.ReadAllLines(IO.Path.Combine(folder, "Fenster.csv"))
            Assert.Equal("RkvId;Winkel;Winkel Text;Länge;Höhe;Baujahr;Bauart;Kategorie;RkvId Raum;Tuerschildnummer;Raumbuchnummer;Nutzung;GewerkID;GewerkLB", csv(0))
            ' The line follows the header: angle 0,00 with text N, length 120, height 150, then
            ' year, construction, category and the room's data.
            Assert.Contains(F001 & ";0,00;N;120;150;1985;Isolierglas Holz;BEHEIZT;10000100010100R001;E.01;RB-001;Büro;46;Fenster", csv)
            ' F004 has no year and no construction, so those two columns stay empty.
            Assert.Contains("10000100010100F004;90,00;O;100;120;;;BEHEIZT;10000100010100R002;E.02;RB-002;Flur;46;Fenster", csv)
            ' One header line and six data lines.
            Assert.Equal(7, csv.Length)
            Assert.Equal({"Save As", "Wollen Sie die Auswetung öffnen?"}, s.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub UpperFloorIsSummedPerOutlineCategoryAndItsWindowWithoutBaujahrEvaluated()
        ' The upper floor has a heated and an unheated outline, summed apart: 3,6 + 1,2 + 1,8 =
        ' 6,6 over four windows, and 1,2 for the single unheated one.
        Using s As New Session()
            s.Host.SwitchPlan(Session.Plan("10000100010101"))
            s.Click("cmdCheckCurrentLieg")
            s.Click("cmdRunCalc")
            Assert.Empty(s.Dialogs)
            Assert.Equal({"Fenster|BEHEIZT|N|3,6|2", "Fenster|BEHEIZT|O|1,2|1", "Fenster|BEHEIZT|S|1,8|1", "|BEHEIZT| Gesamt:|6,6|4",
                          "Fenster|UNBEHEIZT|O|1,2|1", "|UNBEHEIZT| Gesamt:|1,2|1"}, Grid(s))
            Assert.Contains("GarlaRen.LROOEDataCollector: EKZAusgew = Ja", Published(s, "10000100010101F001"))
        End Using
    End Sub

    <Fact>
    Public Sub RunAsksForACheckFirstAndWarnsOfAHighTolerance()
        Using s As New Session()
            ' A run before any check shows only a reminder, since the check collects the data the
            ' run needs.
            s.Click("cmdRunCalc")
            Assert.Equal({"Bitte zuerst die Liegenschaft prüfen um die Daten für die Auswertung zu sammeln!"}, s.Dialogs)
            s.Click("cmdCheckCurrentLieg")
            ' A tolerance of 5 draws a warning, yet the run still fills the same seven rows.
            s.Find(Of NumericUpDown)("numTol").Value = 5
            s.Click("cmdRunCalc")
            Assert.StartsWith("Achtung Sie haben die Berechnungen mit einem erhöhten Toleranzwert gestartet!", s.Dialogs.Last())
            Assert.Equal(7, Grid(s).Length)
        End Using
    End Sub

    <Fact>
    Public Sub FaultyPlansAreReportedAndNotEvaluated()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ekz-" & Guid.NewGuid().ToString("N"))).FullName
        ' Three plans fail in different ways: one cannot be read, one has a duplicate outline, a
        ' Symbol window and a badly formed door id, and one has no outline at all.
        Dim plans As New Dictionary(Of String, String) From {
            {"broken.dwf", "<Plan>"},
            {"faulty.dwf", "<Plan><Element Type='PolyLine' GewerkID='0' Name='AG1' AcadLayer='AUSSENGRENZE' Points='0,0 1,0 1,1 0,0'/>" &
                           "<Element Type='PolyLine' GewerkID='0' Name='AG1' AcadLayer='AUSSENGRENZE_BEHEIZT' Points='0,0 1,0 1,1 0,0'/>" &
                           "<Element Type='Symbol' GewerkID='46' RKVId='10000100010100F009' Name='F9'/>" &
                           "<Element Type='PolyLine' GewerkID='47' RKVId='100001T1' Name='T1' Points='0,0 1,0'/></Plan>"},
            {"nooutline.dwf", "<Plan><Element Type='PolyLine' GewerkID='46' RKVId='10000100010100F001' Name='F1' Points='0,0 1,0'/></Plan>"}}
        Dim reports As New List(Of String)
        For Each plan In plans
            IO.File.WriteAllText(IO.Path.Combine(folder, plan.Key), plan.Value)
            Dim drawings As New List(Of XMLDoc), info As String = Nothing
            ' CheckLieg is called directly on each file; no plan may be collected into drawings,
            ' and info receives the report text.
            CheckVitals.CheckLieg("100001", Session.Database, info, drawings, True, IO.Path.Combine(folder, plan.Key))
            Assert.Empty(drawings)
            reports.Add(info)
        Next
        Assert.Contains("  Fehler: Der Plan konnte nicht geladen werden.", reports(0))
        ' Both outlines are named AG1 on different layers, so the name alone makes them
        ' duplicates; the Symbol still counts as a window and the door as a door although both are
        ' rejected.
        Assert.Contains("  Aussengrenzen: 2, Fenster: 1, Türen: 1" & vbCrLf & "  Fehler: Die Aussengrenze AG1 ist doppelt vorhanden." & vbCrLf &
                        "  Fehler: F9 ist keine Polylinie." & vbCrLf & "  Fehler: T1 hat keine gültige RKV-Id (100001T1)." & vbCrLf, reports(1))
        ' F001 has EKZ data, so none of the one window lacks it.
        Assert.Contains("  Fehler: Keine Aussengrenze gefunden." & vbCrLf & "Fenster ohne EKZ-Daten: 0 von 1", reports(2))
    End Sub
End Class
