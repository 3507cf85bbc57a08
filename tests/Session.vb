Imports System.Reflection
Imports Host
Imports ISH.XMLStructure
Imports ISH.XMLStructure.XMLDocument
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host example started with a plug-in on the sample property, the sample data reloaded
''' first. Dialogs that open meanwhile are recorded and answered through Answer.
''' </summary>
Public Class Session
    Implements IDisposable

    ''' <summary>
    ''' The sample folder is resolved against the test binary's base directory, so the sample files
    ''' must sit beside the compiled test assembly.
    ''' </summary>
    Public Shared ReadOnly Sample As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample")
    ''' <summary>
    ''' Every session shares this one data source, and each constructor reloads its data; the
    ''' assembly attribute above turns off parallel runs so that two sessions never reload or query
    ''' it at the same time.
    ''' </summary>
    Public Shared ReadOnly Database As ISHDataSource = XMLProject.Load(IO.Path.Combine(Sample, "project.xml")).GetDataSource("FMS")
    Public ReadOnly Host As HostWindow
    ''' <summary>
    ''' Holds the text of each modal dialog the timer noticed, in the order noticed; each dialog
    ''' appears once, however long it stays open.
    ''' </summary>
    Public ReadOnly Dialogs As New List(Of String)
    ''' <summary>
    ''' Given a dialog and its text, how to close it; None leaves it open.
    ''' </summary>
    Public Answer As Func(Of Form, String, DialogResult) = Function(f, text) DialogResult.OK
    ''' <summary>
    ''' A WinForms timer ticks through the message loop, and a modal dialog's own loop keeps
    ''' pumping, so ticks still arrive while PerformClick or Start is blocked on a dialog; the timer
    ''' polls every 50 ms.
    ''' </summary>
    Private ReadOnly m_Timer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Forms already recorded, so that a dialog left open by None is neither recorded nor answered
    ''' again on later ticks.
    ''' </summary>
    Private ReadOnly m_Answered As New HashSet(Of Form)

    Public Sub New(Optional plugInClass As String = "GarlaRen.EKZMain")
        ' The sample rows are reset before the host starts, so each test sees the counts the tests
        ' assert against.
        Database.ExcecuteNonQuery(IO.File.ReadAllText(IO.Path.Combine(Sample, "data.sql")))
        ' The timer is started before the host so that dialogs shown during startup are answered
        ' too.
        AddHandler m_Timer.Tick, AddressOf AnswerDialogs
        m_Timer.Start()
        Host = New HostWindow(IO.Path.Combine(Sample, "project.xml"), plugInClass)
        Host.Start()
        ' Runs the queued messages so work posted during startup has finished before the test
        ' inspects controls.
        Application.DoEvents()
    End Sub

    Public Shared Function Plan(floor As String) As String
        ' For example, Plan("F") yields sample\objman\100001\PLANARCHIV\BESTANDSPLAENE\F.dwf.
        Return IO.Path.Combine(Sample, "objman", "100001", "PLANARCHIV", "BESTANDSPLAENE", floor & ".dwf")
    End Function

    Public Function Find(Of T As Control)(name As String) As T
        ' Searches the plug-in's controls at every depth and takes the first match; no match
        ' throws on the index, and a match of another type throws on the cast.
        Return CType(Host.PlugIn.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Opens the tab page holding the button and clicks it.
    ''' </summary>
    Public Sub Click(name As String)
        Dim button As Button = Find(Of Button)(name)
        Dim parent As Control = button.Parent
        ' Climbs to the root and selects every enclosing tab page, outer and inner, because
        ' PerformClick raises Click only when the button can be selected, and a button on a hidden
        ' tab cannot.
        While parent IsNot Nothing
            If TypeOf parent Is TabPage Then CType(parent.Parent, TabControl).SelectedTab = CType(parent, TabPage)
            parent = parent.Parent
        End While
        button.PerformClick()
        Application.DoEvents()
    End Sub

    Public Sub ClickLink(name As String)
        Dim link As LinkLabel = Find(Of LinkLabel)(name)
        ' OnLinkClicked is protected, so it is called through reflection with the label's first
        ' link, raising LinkClicked as a user click would.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
        Application.DoEvents()
    End Sub

    Public Shared Function Rows(sql As String, ParamArray values As Object()) As String()
        ' Each row becomes its fields joined by "|"; a DBNull field turns into an empty string, so
        ' a null middle column gives "id||value".
        Return (From r As DataRow In Database.RunQuery(sql, values).Rows Select String.Join("|", r.ItemArray)).ToArray()
    End Function

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        ' The open forms are copied to a list first, because answering a dialog can close it and
        ' change the collection during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Add returns False for a form seen before, so only new modal forms pass.
            If f.Modal AndAlso m_Answered.Add(f) Then
                Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' A form with a private msgbox_text field reports that field's value; any other
                ' form reports its caption.
                Dim text As String = If(message Is Nothing, f.Text, CStr(message.GetValue(f)))
                Dialogs.Add(text)
                Dim result As DialogResult = Answer(f, text)
                ' Setting DialogResult on a modal form closes it and returns that result to the
                ' code that showed it.
                If result <> DialogResult.None Then f.DialogResult = result
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        ' Disposes every form still open, the host included, so the next session starts with no
        ' leftover windows.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        ' Clears the shared current document so the next session's host does not find this one's.
        XMLDoc.CurrentXMLDoc = Nothing
    End Sub
End Class
