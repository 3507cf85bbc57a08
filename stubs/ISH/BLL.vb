' Stand-in for the host program's business layer: object keys of the current plan, document
' categories, help, rights and the document and report windows.
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.PlugInLib
Imports ISH.XMLStructure
Imports ISH.XMLStructure.XMLDocument
Imports ISH.XMLStructure.XMLDocument.XMLEntities

Namespace ISH.BLL.Common
    ''' <summary>
    ''' Keys of the current plan, taken from its rooms (RKV ids: 6 characters property, 10
    ''' object, 14 floor).
    ''' </summary>
    Public Class ObjectKeyProvider
        Public Const RaumGewerkId As Integer = 1

        Private Shared Function RoomKeys(length As Integer) As String()
            If XMLDoc.CurrentXMLDoc Is Nothing OrElse XMLDoc.CurrentXMLDoc.GraphDoc Is Nothing Then Return {}
            Return (From gb As ISHGBase In XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects
                    Where gb.GewerkID = RaumGewerkId AndAlso gb.RKVId IsNot Nothing AndAlso gb.RKVId.Length >= length
                    Select gb.RKVId.Substring(0, length) Distinct).ToArray()
        End Function

        Private Shared Function SqlIn(keys As IEnumerable(Of String)) As String
            Return String.Join(",", From k In keys Select "'" & k.Replace("'", "''") & "'")
        End Function

        Public Shared Function GetLiegIds_FromROOMs_Arr() As String()
            Return RoomKeys(6)
        End Function

        Public Shared Function GetLiegIds_FromROOMs_SQLIn() As String
            Return SqlIn(RoomKeys(6))
        End Function

        Public Shared Function GetFloorIds_FromROOMs_SQLIn() As String
            Return SqlIn(RoomKeys(14))
        End Function

        ''' <summary>
        ''' The selected elements that carry the given attribute.
        ''' </summary>
        Public Shared Function GetRKVIds_FromCurrentSel_SQLIn(field As String) As String
            If XMLDoc.CurrentXMLDoc Is Nothing OrElse XMLDoc.CurrentXMLDoc.GraphDoc Is Nothing Then Return ""
            Return SqlIn(From gb As ISHGBase In XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects
                         Where gb.RKVId IsNot Nothing AndAlso CType(gb.AttachedObjects, ISHGraphNode).ThemeFieldValColl.ContainsKey(field)
                         Select gb.RKVId)
        End Function
    End Class
End Namespace

Namespace ISH.BLL
    ''' <summary>
    ''' The host's document register: categories and their document entries.
    ''' </summary>
    Public Class FMDocuments
        Public Shared Sub CreateCategory(ds As ISHDataSource, categoryId As Integer, shortName As String, name As String, providedName As String)
            If ds.RunQuery("select 1 from t_doc_category where categoryid = @p0", categoryId).Rows.Count = 0 Then
                ds.ExcecuteNonQuery("insert into t_doc_category (categoryid, kurz, name, providedname) values (@p0, @p1, @p2, @p3)", categoryId, shortName, name, providedName)
            End If
        End Sub

        Public Shared Sub CreateWord(ds As ISHDataSource, categoryId As Integer, wid As Integer, name As String)
            If ds.RunQuery("select 1 from t_doc_word where categoryid = @p0 and wid = @p1", categoryId, wid).Rows.Count = 0 Then
                ds.ExcecuteNonQuery("insert into t_doc_word (categoryid, wid, name) values (@p0, @p1, @p2)", categoryId, wid, name)
            End If
        End Sub
    End Class

    Public Class ISHHelpProvider
        Inherits HelpProvider

        Public Sub InitializeHelpNamespaceFromType(t As Type)
            HelpNamespace = t.Assembly.GetName().Name & ".chm"
        End Sub
    End Class
End Namespace

Namespace ISH.BLL.LROOE
    Public Class LROOESecurityPolicy
        Public AllowRead As Boolean
        Public AllowWrite As Boolean
    End Class

    ''' <summary>
    ''' Rights from the active project's Right entries; none where no entry is found.
    ''' </summary>
    Public Class LROOESecurityProvider
        Public Shared Function GetInheritedSecPolicy(name As String) As LROOESecurityPolicy
            Dim rights As Boolean() = Nothing
            If XMLProject.ActiveProject IsNot Nothing Then XMLProject.ActiveProject.Rights.TryGetValue(name, rights)
            Return If(rights Is Nothing, New LROOESecurityPolicy, New LROOESecurityPolicy With {.AllowRead = rights(0), .AllowWrite = rights(1)})
        End Function

        Public Shared Function GetInheritedSecPolicyProjectDependend(name As String, project As String) As LROOESecurityPolicy
            Return GetInheritedSecPolicy(name & "|" & project)
        End Function
    End Class

    ''' <summary>
    ''' The host's document window for one category, document and RKV id: lists the documents
    ''' (t_doc_ext), adds one by name and removes the selected one where writing is allowed.
    ''' </summary>
    Public Class FDoc
        Inherits Form
        Public DocServerPath As String
        Public DocServerVerifyPath As String
        Public DocServerTimeOut As Integer
        Public DocServerUse As Boolean
        Private ReadOnly m_ds As ISHDataSource
        Private ReadOnly m_Key As Object()
        Private ReadOnly lstDocs As New ListBox With {.Name = "lstDocs", .Dock = DockStyle.Fill, .DisplayMember = "docname", .ValueMember = "id"}
        Private ReadOnly txtName As New TextBox With {.Name = "txtName", .Dock = DockStyle.Bottom}
        Private ReadOnly lblServer As New Label With {.Dock = DockStyle.Top, .AutoSize = True}

        Public Sub New(ds As ISHDataSource, pm As PlugInManager, categoryId As Integer, wid As Integer, rkvId As String, allowWrite As Boolean)
            m_ds = ds
            m_Key = {categoryId, wid, rkvId}
            Text = "Dokumente " & rkvId
            Dim cmdAdd As New Button With {.Name = "cmdAdd", .Text = "Hinzufügen", .Dock = DockStyle.Bottom, .Enabled = allowWrite}
            Dim cmdRemove As New Button With {.Name = "cmdRemove", .Text = "Entfernen", .Dock = DockStyle.Bottom, .Enabled = allowWrite}
            Controls.AddRange({lstDocs, lblServer, txtName, cmdAdd, cmdRemove})
            AddHandler cmdAdd.Click, Sub()
                                         If txtName.Text = "" Then Return
                                         m_ds.ExcecuteNonQuery("insert into t_doc_ext (categoryid, wid, rkv_id, docname) values (@p0, @p1, @p2, @p3)", categoryId, wid, rkvId, txtName.Text)
                                         txtName.Text = ""
                                         ListDocuments()
                                     End Sub
            AddHandler cmdRemove.Click, Sub()
                                            If lstDocs.SelectedValue Is Nothing Then Return
                                            m_ds.ExcecuteNonQuery("delete from t_doc_ext where id = @p0", lstDocs.SelectedValue)
                                            ListDocuments()
                                        End Sub
            AddHandler Load, Sub()
                                 lblServer.Text = If(DocServerUse, "Dokumentenserver: " & DocServerPath & " (Prüfung " & DocServerVerifyPath & ", " & DocServerTimeOut & " s)", "ohne Dokumentenserver")
                                 ListDocuments()
                             End Sub
        End Sub

        Private Sub ListDocuments()
            lstDocs.DataSource = m_ds.RunQuery("select id, docname from t_doc_ext where categoryid = @p0 and wid = @p1 and rkv_id = @p2 order by id", m_Key)
        End Sub
    End Class

    ''' <summary>
    ''' The host's report window.
    ''' </summary>
    Public Class FReports
        Inherits Form
        Public ID As Guid = Guid.NewGuid()
        Public SelectedObjects As String
        Public ObjectList As String()
    End Class
End Namespace
