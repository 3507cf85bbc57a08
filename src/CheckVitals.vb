Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.XMLStructure
Imports ISH.XMLStructure.XMLDocument

''' <summary>
''' Prüfung einer Liegenschaft vor der Auswertung ("Aktuelle Liegenschaft prüfen").
''' </summary>
Public Class CheckVitals

    ''' <summary>
    ''' Prüft die Pläne der Liegenschaft und sammelt die fehlerfreien in drawings; info erhält den
    ''' Bericht. Mit path nur dieser (der aktuelle) Plan, sonst alle Bestandspläne der Liegenschaft.
    ''' Ohne ignoreSomePlanErrors bleibt drawings leer, sobald ein Plan fehlerhaft ist.
    ''' </summary>
    Public Shared Sub CheckLieg(liegId As String, ds As ISHDataSource, ByRef info As String, drawings As List(Of XMLDoc), ignoreSomePlanErrors As Boolean, path As String)
        Dim report As New System.Text.StringBuilder()
        Dim files As New List(Of String)
        ' A given path checks just that one file; otherwise every .dwf in the property's
        ' BESTANDSPLAENE folder is checked, sorted by file name so the report lists the plans in a
        ' fixed order.
        If path IsNot Nothing Then
            files.Add(path)
        Else
            Dim folder As String = IO.Path.Combine(EKZMain.PManager.QueryInformation(liegId, "FMS Baum", "objman"), "PLANARCHIV", "BESTANDSPLAENE")
            If IO.Directory.Exists(folder) Then
                files.AddRange(IO.Directory.GetFiles(folder, "*.dwf").OrderBy(Function(f) f))
            Else
                ' Without the folder, no plan is checked and faultyPlans stays 0, but the report
                ' still ends with the window count and the number of drawings.
                report.Append("Planverzeichnis nicht gefunden: " & folder & vbCrLf)
            End If
        End If

        Dim windowIds As New List(Of String)
        Dim faultyPlans As Integer = 0
        For Each file As String In files
            Dim errors As New List(Of String)
            report.Append("Plan " & IO.Path.GetFileName(file) & vbCrLf)
            Dim doc As XMLDoc = XMLDoc.CurrentXMLDoc
            ' The plan that is already open is reused when its XMLPath equals the file, so it is
            ' not loaded twice.
            If doc Is Nothing OrElse doc.XMLPath <> file Then doc = XMLDoc.LoadFromXML(file, False, True, False)
            If doc Is Nothing OrElse doc.GraphDoc Is Nothing Then
                errors.Add("Der Plan konnte nicht geladen werden.")
            Else
                Dim outlines As New List(Of String), windows As Integer = 0, doors As Integer = 0
                For Each gb As ISHGBase In doc.GraphDoc.GraphObjects
                    ' Like with a trailing * matches every layer that starts with the prefix, such
                    ' as AUSSENGRENZE_BEHEIZT. Each repeat of a name within one plan adds an
                    ' error, so three outlines named A give two errors.
                    If gb.AcadLayer Like Declarations.Aussengrenze & "*" Then
                        If outlines.Contains(gb.Name) Then errors.Add("Die Aussengrenze " & gb.Name & " ist doppelt vorhanden.")
                        outlines.Add(gb.Name)
                    ElseIf gb.GewerkID = EKZMain.FeGewerkId OrElse gb.GewerkID = EKZMain.TuerGewerkId Then
                        If gb.GewerkID = EKZMain.FeGewerkId Then
                            windows += 1
                            ' Ids are gathered from every plan, faulty ones included, and before
                            ' the id check below, so a Nothing or short id can enter this list.
                            windowIds.Add(gb.RKVId)
                        Else
                            doors += 1
                        End If
                        If Not TypeOf gb Is ISHGPolyLine Then errors.Add(gb.Name & " ist keine Polylinie.")
                        If gb.RKVId Is Nothing OrElse gb.RKVId.Length < 14 Then errors.Add(gb.Name & " hat keine gültige RKV-Id (" & gb.RKVId & ").")
                    End If
                Next
                report.Append("  Aussengrenzen: " & outlines.Count & ", Fenster: " & windows & ", Türen: " & doors & vbCrLf)
                If outlines.Count = 0 Then errors.Add("Keine Aussengrenze gefunden.")
            End If
            For Each e As String In errors
                report.Append("  Fehler: " & e & vbCrLf)
            Next
            ' Only an error-free plan is added, and drawings is not emptied at the start, so
            ' entries the caller passed in stay unless the rule further down clears them.
            If errors.Count = 0 Then
                drawings.Add(doc)
            Else
                faultyPlans += 1
            End If
        Next

        ' Known ids are the rkv_id values whose first six characters equal liegId. Each collected
        ' id counts once: 5 collected ids with 3 of them known give "Fenster ohne EKZ-Daten: 2 von
        ' 5".
        Dim known As New HashSet(Of String)(From row As DataRow In ds.RunQuery("select rkv_id from t_ekz_fensterzusatz where left(rkv_id,6) = @p0", liegId).Rows
                                            Select CStr(row("rkv_id")))
        report.Append("Fenster ohne EKZ-Daten: " & windowIds.Where(Function(id) Not known.Contains(id)).Count() & " von " & windowIds.Count & vbCrLf)

        ' When errors are not ignored, one faulty plan empties drawings, which drops the good
        ' plans and anything the caller had put there.
        If faultyPlans > 0 AndAlso Not ignoreSomePlanErrors Then
            drawings.Clear()
            report.Append(faultyPlans & " Plan/Pläne fehlerhaft - es wird nichts ausgewertet." & vbCrLf)
        End If
        report.Append(drawings.Count & " Plan/Pläne für die Auswertung.")
        ' info is written only here, so if a load or the query throws, the caller's info keeps its
        ' old value.
        info = report.ToString()
    End Sub

End Class
