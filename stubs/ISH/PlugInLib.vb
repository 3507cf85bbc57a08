' Stand-in for the host program's plug-in library: the plug-in base class, the plug-in manager
' (providers, published element data, object folders, help), the plug-in attributes and the
' header control of a plug-in window.
Imports ISH.ISH2DEngine.ISHDocuments
Imports ISH.ISHCollections
Imports ISH.XMLStructure
Imports ISH.XMLStructure.XMLDocument

Namespace ISH.PlugInLib.PlugInLib
    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute
        Inherits Attribute
        Public ReadOnly Caption As String

        Public Sub New(name As String, hidden As Boolean, caption As String, inMenu As Boolean, iconPath As String, docked As Boolean)
            Me.Caption = caption
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class SecurityInfoAttribute
        Inherits Attribute

        Public Sub New(rights As String())
        End Sub
    End Class
End Namespace

Namespace ISH.PlugInLib

    Public Interface IPlugIn
        Property ContainerForm As Form
    End Interface

    ''' <summary>
    ''' Base of a plug-in: a control that the host puts into its container form and informs of
    ''' plan and selection changes.
    ''' </summary>
    Public MustInherit Class AbstractPlugInUC
        Inherits UserControl
        Implements IPlugIn

        ''' <summary>
        ''' The host's manager, there already while the plug-in is being constructed.
        ''' </summary>
        Public ReadOnly Property PlugInManager As PlugInManager = ISH.PlugInLib.PlugInManager.Current
        Public Property ContainerForm As Form Implements IPlugIn.ContainerForm
        Public Property ContainerFormMenu As MenuStrip

        Public MustOverride Sub GraphDocChanged(GraphDoc As ISHGDocument)
        Public MustOverride Sub InitializeContainerForm()
        Public MustOverride Function InitializePlugIn(GraphDoc As ISHGDocument, CurrXMLDoc As XMLDoc) As Boolean
        Public MustOverride Function ShutDownPlugIn() As Boolean
        Public MustOverride Sub XMLDocChanged(CurrXMLDoc As XMLDoc)
        Public MustOverride Sub SelectedGraphElementsChanged(Elements As ISHHashArrayList)
    End Class

    Public Class PlugInManager
        Friend Shared Current As PlugInManager
        ''' <summary>
        ''' The folder of the host's application data (templates).
        ''' </summary>
        Public Shared AppDataPath As String = AppDomain.CurrentDomain.BaseDirectory

        Public ReadOnly ElementsDataProviders As New Dictionary(Of String, IElementsDataProvider)
        ''' <summary>
        ''' Published properties by target, provided name and element key.
        ''' </summary>
        Private ReadOnly m_Published As New Dictionary(Of Tuple(Of String, String, String), Dictionary(Of String, PropertyValue))
        ''' <summary>
        ''' Raised for every publication; a key of Nothing asks the target to refresh.
        ''' </summary>
        Public Event InformationPublished(target As String, key As String)

        Public Sub New()
            Current = Me
        End Sub

        ''' <summary>
        ''' Keeps the properties published for an element; Nothing withdraws them.
        ''' </summary>
        Public Sub PublishInformation(target As String, providedName As String, key As String, props As Dictionary(Of String, PropertyValue))
            If key IsNot Nothing Then
                Dim id = Tuple.Create(target, providedName, key)
                If props Is Nothing Then m_Published.Remove(id) Else m_Published(id) = props
            End If
            RaiseEvent InformationPublished(target, key)
        End Sub

        ''' <summary>
        ''' Everything published for one element, with the target it was published to.
        ''' </summary>
        Public Function PublishedFor(key As String) As List(Of KeyValuePair(Of String, PropertyValue))
            Return (From entry In m_Published Where entry.Key.Item3 = key
                    From p In entry.Value.Values Select New KeyValuePair(Of String, PropertyValue)(entry.Key.Item1, p)).ToList()
        End Function

        ''' <summary>
        ''' The folder of an object ("FMS Baum", "objman"): the project's objman folder and the key.
        ''' </summary>
        Public Function QueryInformation(key As String, tree As String, info As String) As String
            Dim root As String = Nothing
            If tree <> "FMS Baum" OrElse XMLProject.ActiveProject Is Nothing OrElse Not XMLProject.ActiveProject.Folders.TryGetValue(info, root) Then
                Return String.Empty
            End If
            Return IO.Path.Combine(root, key)
        End Function

        ''' <summary>
        ''' The host shows the help topic; this stand-in cannot show a CHM file and names it.
        ''' </summary>
        Public Sub ShowHelp(owner As Control, topic As String)
            MessageBox.Show(owner, topic, "Hilfe")
        End Sub
    End Class

    ''' <summary>
    ''' The title bar of a plug-in window with its help and report buttons.
    ''' </summary>
    Public Class ucHeader
        Inherits UserControl
        Private ReadOnly lblTitle As New Label With {.Dock = DockStyle.Fill, .Font = New Font("Arial", 14), .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly cmdHelp As New Button With {.Name = "cmdHelp", .Text = "?", .Dock = DockStyle.Right, .Width = 40}
        Private ReadOnly cmdReports As New Button With {.Name = "cmdReports", .Text = "Berichte", .Dock = DockStyle.Right, .Width = 80}
        Public Event HelpClicked As EventHandler
        Public Event ReportClicked As EventHandler

        Public Sub New()
            Controls.AddRange({lblTitle, cmdReports, cmdHelp})
            AddHandler cmdHelp.Click, Sub(s, e) RaiseEvent HelpClicked(Me, e)
            AddHandler cmdReports.Click, Sub(s, e) RaiseEvent ReportClicked(Me, e)
        End Sub

        Public Property Title As String
            Get
                Return lblTitle.Text
            End Get
            Set(value As String)
                lblTitle.Text = value
            End Set
        End Property

        Public Property ShowHelp As Boolean
            Get
                Return cmdHelp.Visible
            End Get
            Set(value As Boolean)
                cmdHelp.Visible = value
            End Set
        End Property

        Public Property ShowReports As Boolean
            Get
                Return cmdReports.Visible
            End Get
            Set(value As Boolean)
                cmdReports.Visible = value
            End Set
        End Property
    End Class

End Namespace
