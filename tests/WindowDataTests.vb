Imports Xunit

Public Class WindowDataTests
    Private Const F001 As String = "10000100010100F001", F002 As String = "10000100010100F002", F004 As String = "10000100010100F004"
    ''' <summary>
    ''' Prefix of each published line; the expected texts join such lines with CRLF.
    ''' </summary>
    Private Const Collector As String = "GarlaRen.LROOEDataCollector: "

    ''' <summary>
    ''' Goes through Session.Click, which brings the button's tab forward before clicking.
    ''' </summary>
    Private Shared Sub Assign(s As Session, baujahr As String, aufbau As String)
        s.Find(Of TextBox)("txtBaujahr").Text = baujahr
        s.Find(Of ComboBox)("cmbAufbau").Text = aufbau
        s.Click("cmdZuweisen")
    End Sub

    <Fact>
    Public Sub AssignReplacesTheDataOfTheSelectedWindowsAndPublishesIt()
        Using s As New Session()
            s.Host.SelectElements(F001, F004)
            ' The construction type is one not offered at startup.
            Assign(s, "2001", "Dreifachglas")
            ' Rows come back as id|Baujahr|Aufbau, sorted by id, so both windows now hold the new
            ' values.
            Assert.Equal({F001 & "|2001|Dreifachglas", F004 & "|2001|Dreifachglas"}, Session.Rows("select * from t_ekz_fensterzusatz where rkv_id in (@p0, @p1) order by rkv_id", F001, F004))
            Dim types As ComboBox = s.Find(Of ComboBox)("cmbAufbau")
            ' After an assignment the new type is offered in the list too.
            Assert.Contains("Dreifachglas", From item In types.Items Select types.GetItemText(item))
            ' F001 already had stored data, so only F004 is new and the assigned count goes from 4
            ' to 5.
            Assert.Equal("Anzahl der Fenster in dieser Liegenschaft: 11. Davon zugewiesen: 5", s.Find(Of Label)("lblLiegInfo").Text)
            ' Aufbau is published before Baujahr.
            Assert.Equal(Collector & "EKZFeAufbau = Dreifachglas" & vbCrLf & Collector & "EKZFeBaujahr = 2001", s.Host.PublishedText)
        End Using
    End Sub

    <Fact>
    Public Sub AssignStoresAnEmptyBaujahrAsNullAndRefusesTextKeepingTheStoredData()
        Using s As New Session()
            s.Host.SelectElements(F001)
            ' An empty Baujahr is stored as NULL, which Rows shows as nothing between the pipes.
            Assign(s, "", "Einfachglas")
            Assert.Equal({F001 & "||Einfachglas"}, Session.Rows("select * from t_ekz_fensterzusatz where rkv_id = @p0", F001))
            ' A Baujahr that is not a number is refused; the row keeps the earlier values and one
            ' error dialog, closed by the default OK answer, is recorded.
            Assign(s, "19x5", "Doppelglas")
            Assert.Equal({F001 & "||Einfachglas"}, Session.Rows("select * from t_ekz_fensterzusatz where rkv_id = @p0", F001))
            Assert.Single(s.Dialogs, Function(d) d.StartsWith("Fehler beim Zuweisen der Fensterdaten!"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheDataOfTheSelectedWindowsAndWithdrawsIt()
        Using s As New Session()
            s.Host.SelectElements(F001, F002)
            s.Click("cmdZuweisungLoe")
            Assert.Empty(Session.Rows("select * from t_ekz_fensterzusatz where rkv_id in (@p0, @p1)", F001, F002))
            ' Both windows had stored data, so the assigned count falls from 4 to 2.
            Assert.Equal("Anzahl der Fenster in dieser Liegenschaft: 11. Davon zugewiesen: 2", s.Find(Of Label)("lblLiegInfo").Text)
            Assert.Equal("", s.Host.PublishedText)
        End Using
    End Sub

    <Fact>
    Public Sub PlanChangePublishesTheAssignedWindowsOfTheNewPlanOnly()
        Using s As New Session()
            s.Host.SelectElements(F001)
            ' Selecting a window with stored data publishes its values at once.
            Assert.Equal(Collector & "EKZFeAufbau = Isolierglas Holz" & vbCrLf & Collector & "EKZFeBaujahr = 1985", s.Host.PublishedText)
            s.Host.SwitchPlan(Session.Plan("10000100010101"))
            ' After the switch nothing stays published for the previous plan's window.
            Assert.Empty(s.Host.Manager.PublishedFor(F001))
            s.Host.SelectElements("10000100010101F001")
            ' This window's Baujahr is NULL, so its published line ends right after "= ".
            Assert.Equal(Collector & "EKZFeAufbau = Einfachglas" & vbCrLf & Collector & "EKZFeBaujahr = ", s.Host.PublishedText)
        End Using
    End Sub
End Class
