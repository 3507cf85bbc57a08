Imports Xunit

''' <summary>
''' Covers the older report window: choosing objects and the rows and cells the report writes into
''' the template's sheets.
''' </summary>
Public Class OldReportTests
    ''' <summary>
    ''' Display text of each entry as the list control formats it, so data-bound items compare as
    ''' plain strings.
    ''' </summary>
    Private Shared Function Items(list As ListControl, entries As IList) As String()
        Return (From item In entries.Cast(Of Object)() Select list.GetItemText(item)).ToArray()
    End Function

    ''' <summary>
    ''' The cells the Excel stand-in shows for a sheet of the last report.
    ''' </summary>
    Private Shared Function Cells(sheet As String) As Dictionary(Of String, String)
        ' The last open form whose title has this prefix belongs to the latest report.
        Dim window As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) f.Text.StartsWith("Excel"))
        ' A sheet is a ListView named after it: item text is the cell address, the first subitem
        ' its value; a repeated address would make ToDictionary throw.
        Return CType(window.Controls.Find(sheet, True)(0), ListView).Items.Cast(Of ListViewItem).ToDictionary(Function(i) i.Text, Function(i) i.SubItems(1).Text)
    End Function

    Private Shared Sub ChooseObject(s As Session)
        ' Choosing property 100001 and pressing cmdAdd puts its object into the object list, the
        ' starting point of the report tests.
        s.Find(Of ComboBox)("cbLiegenschaft").SelectedValue = "100001"
        s.Click("cmdAdd")
    End Sub

    <Fact>
    Public Sub PropertyAndObjectChoicesFillTheObjectList()
        ' Session is given the older plug-in's type name.
        Using s As New Session("GarlaRen.EKZMain_old")
            Dim properties As ComboBox = s.Find(Of ComboBox)("cbLiegenschaft")
            Assert.Equal({"Bitte wählen", "100001 Verwaltung Nord", "200002 Depot Süd"}, Items(properties, properties.Items))
            ChooseObject(s)
            Assert.Equal({"1000010001"}, Items(s.Find(Of ComboBox)("cbObjekt"), s.Find(Of ComboBox)("cbObjekt").Items))
            ' Adding the same object again is refused with a dialog, and the list keeps one entry.
            s.Click("cmdAdd")
            Assert.Equal({"Eintrag bereits vorhanden. "}, s.Dialogs)
            Dim objects As ListBox = s.Find(Of ListBox)("lstObjects")
            Assert.Equal({"1000010001"}, Items(objects, objects.Items))
            ' The property combo stays locked while the list holds an object and is released once
            ' it is empty.
            Assert.False(properties.Enabled)
            objects.SelectedIndex = 0
            s.Click("cmdDel")
            Assert.Empty(Items(objects, objects.Items))
            Assert.True(properties.Enabled)
            s.Find(Of CheckBox)("chkInfo").Checked = False
            Assert.True(s.Find(Of SplitContainer)("SplitContainer1").Panel2Collapsed)
        End Using
    End Sub

    ''' <summary>
    ''' Rows of sheet GG from row 66 as "A|E|F|G".
    ''' </summary>
    Private Shared Function GGRows() As String()
        Dim gg As Dictionary(Of String, String) = Cells("GG")
        ' Rows 66 to 165 with a value in column A; A is taken whole, E, F and G cut to five
        ' characters.
        Return (From row In Enumerable.Range(66, 100) Where gg.ContainsKey("A" & row)
                Select String.Join("|", From column In "AEFG" Select Left(gg(column & row), If(column = "A"c, 99, 5)))).ToArray()
    End Function

    Private Shared Function Messages(s As Session) As String()
        ' Drops the first 22 characters of each message so only the text after them is compared.
        Return (From item As ListViewItem In s.Find(Of ListView)("lstInfo").Items Select item.Text.Substring(22)).ToArray()
    End Function

    <Fact>
    Public Sub ReportFillsTheFloorAndFacadeRowsOfTheTemplate()
        Using s As New Session("GarlaRen.EKZMain_old")
            ChooseObject(s)
            s.Click("Button1")
            Dim rows As String() = GGRows()
            ' The first six rows are the floor blocks with their areas in E and F and height in G;
            ' the facade rows after them are sorted so their written order does not matter.
            Assert.Equal({"Erdgeschoss|14,14|14,14|3", "GF|14,14|14,14|3", "KD|14,14|14,14|3", "1. Obergeschoss|14,69|14,69|2,8", "OD|14,69|14,69|2,8", "AD|4|4|2,8"}, rows.Take(6))
            Assert.Equal({"N|20|2,8|0", "N|20|3|0", "O|10|2,8|0", "O|10|3|0", "O|4|2,8|0", "S|20|2,8|0", "S|20|3|0", "W|10|2,8|0", "W|10|3|0"}, rows.Skip(6).OrderBy(Function(r) r))
            Assert.Equal({"Could not load file or assembly 'PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35' or one of its dependencies.",
                          "Bericht wurde abgeschlossen."}, s.Dialogs)
            Assert.Equal("Beginne Energiekennzahlenreport. ", Messages(s).First())
            Assert.Equal("Fertig.", Messages(s).Last())
        End Using
    End Sub

    <Fact>
    Public Sub FloorRowsSumLowerAndUpperFloorsAndStopAtAnUnreadableValue()
        Using s As New Session("GarlaRen.EKZMain_old")
            ' Adds a block below the ground floor and a second block for the upper floor with
            ' another height, so sums and the duplicate warning show.
            Session.Database.ExcecuteNonQuery("insert into t_items_area values (@p0, 61, @p1, NULL), (@p2, 61, @p3, NULL)",
                                              "10000100010099", "GESCHOSSFLAECHE:250.00m2\nMITTLERE_GESCHOSSHOEHE:2.50 m\n",
                                              "10000100010101", "GESCHOSSFLAECHE:216.00m2\nMITTLERE_GESCHOSSHOEHE:3.10 m\n")
            ChooseObject(s)
            s.Click("Button1")
            Dim rows As String() = GGRows()
            ' The added block comes first without a name; KD rises from 14,14 to 17,32, and OD and
            ' AD take height 3,1 from the later upper-floor block.
            Assert.Equal({"|15,81|15,81|2,5", "Erdgeschoss|14,14|14,14|3", "GF|14,14|14,14|3", "KD|17,32|17,32|3", "1. Obergeschoss|14,69|14,69|2,8",
                          "1. Obergeschoss|14,69|14,69|3,1", "OD|14,69|14,69|3,1", "AD|4|4|3,1"}, rows.Take(8))
            Assert.Contains("O|4|2,8|0", rows)
            Assert.Contains("Geschossblock kommt mehrfach vor - eventuell werden falsche Daten zur Berechnung der Höhe herangezogen!.", Messages(s))

            ' A ground-floor value that is not a number stops the rows after the first block, and
            ' the message names that block's RKV id.
            Session.Database.ExcecuteNonQuery("update t_items_area set attributes = @p0 where rkv_id = @p1", "GESCHOSSFLAECHE:k.A.\n", "10000100010100")
            s.Click("Button1")
            Assert.Equal({"|15,81|15,81|2,5"}, GGRows())
            Assert.Contains("Ein Wert im Geschossblock wurde nicht ordnungsgemäß eingetragen." & vbCrLf & "RKV Id: 10000100010100", Messages(s))
        End Using
    End Sub

    ''' <summary>
    ''' Under Mono the report stops at WriteFensterdaten (WPF does not load), before this step, so
    ''' the steps are called as ExcelAusgabe calls them.
    ''' </summary>
    <Fact>
    Public Sub AddressIsLookedUpByThePropertyOfTheFirstObject()
        Using s As New Session("GarlaRen.EKZMain_old")
            For Each [step] In {New Object() {"OpenExcelApp", IO.Path.Combine(ISH.PlugInLib.PlugInManager.AppDataPath, "Templates\EKZ.xls")},
                                New Object() {"Liegenschaftsinformation", "'1000010001'"}}
                ' Each step is a non-public instance method found by name and called with its one
                ' argument: first the template path, then the quoted object list.
                GetType(GarlaRen.EKZMain_old).GetMethod(CStr([step](0)), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Host.PlugIn, {[step](1)})
            Next
            Dim address As Dictionary(Of String, String) = Cells("EA-NWG")
            ' Address cells B10 to B13 come from the property of object 1000010001.
            Assert.Equal({"Hauptstraße 1", "Musterstadt", "12345", "Land Musterland"}, {address("B10"), address("B11"), address("B12"), address("B13")})
        End Using
    End Sub
End Class
