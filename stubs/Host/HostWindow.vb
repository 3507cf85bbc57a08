' Host example: stands in for the CAD/FM host program, which is not rebuilt, and does the host's
' part and no more. It opens the project settings, loads a plan as the current document, creates
' the plug-in class named on its command line, puts it into its container form and calls its
' overrides as the host does. Its window lists the current plan's elements (selecting them
' selects them in the plug-in), switches to another plan of the property and shows what
' plug-ins published for the selected element.
'   Host.exe [plug-in class, default GarlaRen.EKZMain] [project settings, default sample/project.xml]
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.ISHCollections
Imports ISH.PlugInLib
Imports ISH.XMLStructure
Imports ISH.XMLStructure.XMLDocument

Public Class HostWindow
    Inherits Form

    Public ReadOnly Manager As PlugInManager
    Public ReadOnly PlugIn As AbstractPlugInUC
    Private ReadOnly cmbPlans As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList, .FormattingEnabled = True}
    Private ReadOnly lstElements As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended, .IntegralHeight = False}
    Private ReadOnly txtPublished As New TextBox With {.Dock = DockStyle.Bottom, .Multiline = True, .ReadOnly = True, .Height = 150}
    Private m_Selecting As Boolean

    <STAThread>
    Public Shared Sub Main(args As String())
        Dim window As New HostWindow(If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample", "project.xml")),
                                     If(args.Length > 0, args(0), "GarlaRen.EKZMain"))
        window.Start()
        Application.Run(window)
    End Sub

    Public Sub New(settingsPath As String, plugInClass As String)
        Text = "Host - Planelemente"
        StartPosition = FormStartPosition.Manual
        Bounds = New Rectangle(0, 0, 420, 600)
        Controls.AddRange({lstElements, cmbPlans, txtPublished})
        XMLProject.ActiveProject = XMLProject.Load(settingsPath)
        Manager = New PlugInManager()
        Dim startPlan As String = XMLProject.ActiveProject.StartPlan
        XMLDoc.CurrentXMLDoc = XMLDoc.LoadFromXML(startPlan, False, True, False)
        cmbPlans.Items.AddRange(IO.Directory.GetFiles(IO.Path.GetDirectoryName(startPlan), "*.dwf").OrderBy(Function(f) f).ToArray())
        cmbPlans.SelectedItem = startPlan
        ListElements()

        PlugIn = CType(Activator.CreateInstance(Reflection.Assembly.Load("GarlaRen").GetType(plugInClass, True)), AbstractPlugInUC)
        Dim info = PlugIn.GetType().GetCustomAttributes(GetType(ISH.PlugInLib.PlugInLib.PlugInInfoAttribute), False).Cast(Of ISH.PlugInLib.PlugInLib.PlugInInfoAttribute)().FirstOrDefault()
        Dim container As New Form With {.Text = If(info Is Nothing, plugInClass, info.Caption), .ClientSize = PlugIn.Size + New Size(0, 24),
                                        .StartPosition = FormStartPosition.Manual, .Location = New Point(Width + 10, 0)}
        Dim menu As New MenuStrip
        menu.Items.Add("Plug-In")
        PlugIn.Dock = DockStyle.Fill
        container.Controls.AddRange({PlugIn, menu})
        container.MainMenuStrip = menu
        PlugIn.ContainerForm = container
        PlugIn.ContainerFormMenu = menu
        PlugIn.InitializeContainerForm()
        ' The result is not used: EKZMain's InitializePlugIn has an empty body and returns False.
        PlugIn.InitializePlugIn(XMLDoc.CurrentXMLDoc.GraphDoc, XMLDoc.CurrentXMLDoc)

        AddHandler cmbPlans.Format, Sub(s, e) e.Value = IO.Path.GetFileName(CStr(e.ListItem))
        AddHandler cmbPlans.SelectedIndexChanged, Sub() SwitchPlan(CStr(cmbPlans.SelectedItem))
        AddHandler lstElements.SelectedIndexChanged, Sub() If Not m_Selecting Then ElementsSelected()
        AddHandler Manager.InformationPublished, Sub(target, key) ShowPublished()
        AddHandler FormClosing, Sub(s, e)
                                    e.Cancel = Not PlugIn.ShutDownPlugIn()
                                    If Not e.Cancel Then container.Close()
                                End Sub
    End Sub

    ''' <summary>
    ''' Shows the host and the plug-in window and tells the plug-in of the current plan.
    ''' </summary>
    Public Sub Start()
        Show()
        PlugIn.ContainerForm.Show(Me)
        PlugIn.XMLDocChanged(XMLDoc.CurrentXMLDoc)
    End Sub

    ''' <summary>
    ''' Selects the elements with these RKV ids, as the user does in the list.
    ''' </summary>
    Public Sub SelectElements(ParamArray rkvIds As String())
        m_Selecting = True
        lstElements.ClearSelected()
        For i As Integer = 0 To lstElements.Items.Count - 1
            If rkvIds.Contains(CType(lstElements.Items(i), ISHGBase).RKVId) Then lstElements.SetSelected(i, True)
        Next
        m_Selecting = False
        ElementsSelected()
    End Sub

    ''' <summary>
    ''' Opens another plan of the property as the current document.
    ''' </summary>
    Public Sub SwitchPlan(path As String)
        XMLDoc.CurrentXMLDoc = XMLDoc.LoadFromXML(path, False, True, False)
        ListElements()
        PlugIn.GraphDocChanged(XMLDoc.CurrentXMLDoc.GraphDoc)
        PlugIn.XMLDocChanged(XMLDoc.CurrentXMLDoc)
        ElementsSelected()
    End Sub

    ''' <summary>
    ''' What plug-ins published for the selected element, as shown.
    ''' </summary>
    Public ReadOnly Property PublishedText As String
        Get
            Return txtPublished.Text
        End Get
    End Property

    Private Sub ListElements()
        m_Selecting = True
        lstElements.Items.Clear()
        lstElements.Items.AddRange(XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects.ToArray())
        m_Selecting = False
    End Sub

    Private Sub ElementsSelected()
        Dim selection As New ISHHashArrayList
        selection.AddRange(lstElements.SelectedItems)
        XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects = selection
        PlugIn.SelectedGraphElementsChanged(selection)
        ShowPublished()
    End Sub

    Private Sub ShowPublished()
        Dim gb As ISHGBase = TryCast(lstElements.SelectedItem, ISHGBase)
        txtPublished.Text = If(gb Is Nothing, "", String.Join(vbCrLf, From p In Manager.PublishedFor(gb.RKVId) Select p.Key & ": " & p.Value.Name & " = " & p.Value.Value))
    End Sub
End Class
