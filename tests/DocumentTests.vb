Imports Xunit

''' <summary>
''' Covers the documents link and the help button of the plug-in window; each test opens its own
''' Session and disposes it at the end.
''' </summary>
Public Class DocumentTests
    <Fact>
    Public Sub DocumentLinkOpensThePropertysDocumentsAndCountsThemAgain()
        Using s As New Session()
            Dim listed As String() = Nothing
            ' The callback runs while the documents dialog is open: it records the documents
            ' already listed, then adds a new one by name before confirming.
            s.Answer = Function(f, text)
                           Dim docs As ListBox = CType(f.Controls.Find("lstDocs", True)(0), ListBox)
                           listed = (From item In docs.Items Select docs.GetItemText(item)).ToArray()
                           f.Controls.Find("txtName", True)(0).Text = "Wärmebilder.pdf"
                           CType(f.Controls.Find("cmdAdd", True)(0), Button).PerformClick()
                           Return DialogResult.OK
                       End Function
            s.ClickLink("lblDokument")
            Assert.Equal({"Dokumente 100001"}, s.Dialogs)
            Assert.Equal({"Energieausweis 2010.pdf"}, listed)
            ' The link text carries the document count, so one listed plus one added reads 2.
            Assert.Equal("Dokumentenverwaltung (2)", s.Find(Of LinkLabel)("lblDokument").Text)
            ' Adding the document also leaves exactly one category row and one keyword row in the
            ' database.
            Assert.Equal({"1200|EKZ|Energiekennzahlen|EKZ"}, Session.Rows("select * from t_doc_category"))
            Assert.Equal({"1200|1|Energiekennzahlen"}, Session.Rows("select * from t_doc_word"))
        End Using
    End Sub

    <Fact>
    Public Sub HelpButtonShowsTheEkzTopic()
        Using s As New Session()
            s.Find(Of Button)("cmdHelp").PerformClick()
            Application.DoEvents()
            Assert.Equal({"ms-its:hilfesystem.chm::/EKZ.chm::/EKZ.htm#EKZUeberschrift"}, s.Dialogs)
        End Using
    End Sub
End Class
