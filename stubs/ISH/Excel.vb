' Stand-in for Microsoft Excel, which CreateObject("Excel.Application") finds by its ProgId.
' It opens a workbook template (Excel XML spreadsheet) for its sheet names, keeps the cells
' written through Worksheets(name).Range(address)(row, column) and, made visible, shows each
' sheet's filled cells in a window. There is no COM here, so Marshal.ReleaseComObject refuses it.
Imports System.Runtime.InteropServices

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Friend ReadOnly Sheets As New Dictionary(Of String, Worksheet)
        Friend Window As Form
        Public ReadOnly Property Workbooks As New Workbooks(Me)

        Public Property Visible As Boolean
            Get
                Return Window IsNot Nothing AndAlso Window.Visible
            End Get
            Set(value As Boolean)
                If Window Is Nothing Then
                    Window = New Form With {.Text = "Excel", .Size = New Size(500, 600)}
                    Window.Controls.Add(New TabControl With {.Dock = DockStyle.Fill})
                End If
                Window.Visible = value
                ShowSheets()
            End Set
        End Property

        Public Function Worksheets(name As String) As Worksheet
            Return Sheets(name)
        End Function

        Friend Sub ShowSheets()
            If Window Is Nothing Then Return
            Dim tabs As TabControl = CType(Window.Controls(0), TabControl)
            tabs.TabPages.Clear()
            For Each sheet In Sheets.Values
                Dim list As New ListView With {.Name = sheet.Name, .View = View.Details, .Dock = DockStyle.Fill}
                list.Columns.Add("Zelle", 80)
                list.Columns.Add("Wert", 300)
                tabs.TabPages.Add(New TabPage(sheet.Name))
                tabs.TabPages(tabs.TabPages.Count - 1).Controls.Add(list)
                For Each cell In sheet.Cells
                    ShowCell(sheet, cell.Key.Item1, cell.Key.Item2)
                Next
            Next
        End Sub

        Friend Sub ShowCell(sheet As Worksheet, row As Integer, column As Integer)
            If Window Is Nothing Then Return
            Dim list As ListView = CType(Window.Controls.Find(sheet.Name, True)(0), ListView)
            Dim name As String = Address(row, column)
            If Not list.Items.ContainsKey(name) Then list.Items.Add(New ListViewItem({name, ""}) With {.Name = name})
            list.Items(name).SubItems(1).Text = Convert.ToString(sheet.Cells(Tuple.Create(row, column)))
        End Sub

        Private Shared Function Address(row As Integer, column As Integer) As String
            Dim letters As String = ""
            While column > 0
                letters = Chr(Asc("A"c) + (column - 1) Mod 26) & letters
                column = (column - 1) \ 26
            End While
            Return letters & row
        End Function
    End Class

    Public Class Workbooks
        Private ReadOnly m_App As Application

        Friend Sub New(app As Application)
            m_App = app
        End Sub

        ''' <summary>
        ''' Opens the template: one empty sheet for each sheet it holds.
        ''' </summary>
        Public Sub Open(path As String)
            Dim ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
            ' Excel opens a workbook with its cells, but this stub reads only the sheet names, so
            ' a cell read before it is written gives Nothing. Sheets are kept per application
            ' rather than per workbook, so a second Open replaces sheets of the same name with
            ' empty ones and keeps the rest.
            For Each ws In XDocument.Load(path.Replace("\"c, IO.Path.DirectorySeparatorChar)).Root.Elements(ss + "Worksheet")
                Dim name As String = ws.Attribute(ss + "Name").Value
                m_App.Sheets(name) = New Worksheet(m_App, name)
            Next
            If m_App.Window IsNot Nothing Then m_App.Window.Text = "Excel - " & IO.Path.GetFileName(path)
            m_App.ShowSheets()
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly App As Application
        Public ReadOnly Name As String
        ''' <summary>
        ''' Filled cells by row and column.
        ''' </summary>
        Friend ReadOnly Cells As New SortedDictionary(Of Tuple(Of Integer, Integer), Object)

        Friend Sub New(app As Application, name As String)
            Me.App = app
            Me.Name = name
        End Sub

        ''' <summary>
        ''' The range anchored at an address such as "A1".
        ''' </summary>
        Public Function Range(address As String) As Range
            ' Only a single-cell address such as B3 is parsed here. Excel also accepts areas such
            ' as A1:C3 and names, which this stub does not.
            Dim letters As String = address.TrimEnd("0123456789".ToCharArray()).ToUpperInvariant()
            Dim column As Integer = 0
            For Each c As Char In letters
                column = column * 26 + Asc(c) - Asc("A"c) + 1
            Next
            Return New Range(Me, CInt(address.Substring(letters.Length)), column)
        End Function
    End Class

    Public Class Range
        Private ReadOnly m_Sheet As Worksheet
        Private ReadOnly m_Row As Integer
        Private ReadOnly m_Column As Integer

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
            m_Sheet = sheet
            m_Row = row
            m_Column = column
        End Sub

        ''' <summary>
        ''' The cell at a row and column counted from the range's first cell (1, 1).
        ''' </summary>
        Default Public Property Item(row As Integer, column As Integer) As Object
            Get
                Dim value As Object = Nothing
                m_Sheet.Cells.TryGetValue(Tuple.Create(m_Row + row - 1, m_Column + column - 1), value)
                Return value
            End Get
            Set(value As Object)
                m_Sheet.Cells(Tuple.Create(m_Row + row - 1, m_Column + column - 1)) = value
                m_Sheet.App.ShowCell(m_Sheet, m_Row + row - 1, m_Column + column - 1)
            End Set
        End Property
    End Class

End Namespace
