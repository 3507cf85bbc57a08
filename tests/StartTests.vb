Imports ISH.PlugInLib
Imports Xunit

Public Class StartTests
    ''' <summary>
    ''' Element ids of three windows on the starting plan; their stored data comes from the sample
    ''' data script.
    ''' </summary>
    Private Const F001 As String = "10000100010100F001", F002 As String = "10000100010100F002", F003 As String = "10000100010100F003"

    <Fact>
    Public Sub OpeningShowsHeaderIconTypesProviderAndDocumentCount()
        Using s As New Session()
            Dim header As ucHeader = CType(s.Find(Of Panel)("panTop").Controls(0), ucHeader)
            Assert.Equal("Energiekennzahlen", header.Title)
            Assert.True(header.ShowHelp)
            ' The plug-in's container form must carry an icon of its own rather than the default
            ' one a new form gets.
            Assert.NotSame(New Form().Icon, s.Host.PlugIn.ContainerForm.Icon)
            Dim types As ComboBox = s.Find(Of ComboBox)("cmbAufbau")
            ' The items are compared in order by their displayed text.
            Assert.Equal({"Einfachglas", "Isolierglas Holz", "Isolierglas Kunststoff"}, From item In types.Items Select types.GetItemText(item))
            Assert.IsType(Of GarlaRen.Energiekennzhlen.ElementInfoProvider)(s.Host.Manager.ElementsDataProviders("EKZWindowData"))
            Assert.Equal("Dokumentenverwaltung (1)", s.Find(Of LinkLabel)("lblDokument").Text)
        End Using
    End Sub

    <Fact>
    Public Sub PlanChangeShowsTheWindowStatistics()
        Using s As New Session()
            ' Property-wide figures: eleven windows, of which four have stored data after the
            ' reload.
            Assert.Equal("Anzahl der Fenster in dieser Liegenschaft: 11. Davon zugewiesen: 4", s.Find(Of Label)("lblLiegInfo").Text)
            Assert.Equal("Es befinden sich 6 Fenster in diesem Plan.", s.Find(Of Label)("lblGesInfo").Text)
            ' Switching to another floor's drawing recounts only the window count for the plan.
            s.Host.SwitchPlan(Session.Plan("10000100010101"))
            Assert.Equal("Es befinden sich 5 Fenster in diesem Plan.", s.Find(Of Label)("lblGesInfo").Text)
            ' A plan without property information replaces the plan text with a notice and empties
            ' the property text.
            s.Host.SwitchPlan(Session.Plan("1000010001_LAGEPLAN"))
            Assert.Equal("keine Liegenschaftsinformationen im aktuellen Plan gefunden!", s.Find(Of Label)("lblGesInfo").Text)
            Assert.Equal("", s.Find(Of Label)("lblLiegInfo").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionShowsTheStoredDataOrWarnsOfDifferences()
        Using s As New Session()
            ' The tab is selected directly rather than through Session.Click.
            s.Find(Of TabControl)("TabControl1").SelectedTab = s.Find(Of TabPage)("tpWindows")
            ' Of the four elements, only the two windows count, and since both hold the same
            ' stored data its values fill the fields and the difference notice stays hidden.
            s.Host.SelectElements(F001, F002, "10000100010100T001", "10000100010100R001")
            Assert.Equal("1985", s.Find(Of TextBox)("txtBaujahr").Text)
            Assert.Equal("Isolierglas Holz", s.Find(Of ComboBox)("cmbAufbau").Text)
            Assert.False(s.Find(Of Label)("lblVarInfo").Visible)
            Assert.Equal("Gewählte Fenster: 2", s.Find(Of Label)("lblSelectedInfo").Text)

            ' F001 and F003 hold different stored data, so the notice appears.
            s.Host.SelectElements(F001, F003)
            Assert.True(s.Find(Of Label)("lblVarInfo").Visible)

            ' With no window among the selection, assigning and editing are turned off.
            s.Host.SelectElements("10000100010100T001")
            Assert.False(s.Find(Of Button)("cmdZuweisen").Enabled)
            Assert.False(s.Find(Of Panel)("panWndData").Enabled)
            Assert.Equal("Gewählte Fenster: 0", s.Find(Of Label)("lblSelectedInfo").Text)
        End Using
    End Sub
End Class
