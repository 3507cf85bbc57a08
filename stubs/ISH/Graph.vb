' Stand-in for the host program's plan documents: graphic elements, their attribute values and
' the plan file. A plan is an XML file:
'   <Plan><Element Type="PolyLine|Linie|Symbol" GewerkID="46" RKVId=".." Name=".." Layer=".."
'     AcadLayer=".." Points="x,y x,y .."><Field Name="WEITE" Value="120"/></Element></Plan>
Imports System.Globalization
Imports ISH.ISHCollections
Imports ISH.ISHGeometrics
Imports ISH.ISH2DEngine.ISHDocuments
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.XMLStructure.XMLDocument.XMLEntities

Namespace ISH.ISH2DEngine.ISHGraphObjects
    Public Class ISHLayer
        Public Name As String
    End Class

    Public Class ISHGBase
        Public GewerkID As Integer
        Public RKVId As String
        Public Name As String
        Public AcadLayer As String = ""
        Public LayerName As String
        ''' <summary>
        ''' The element's data node (an ISHGraphNode).
        ''' </summary>
        Public AttachedObjects As Object

        Public ReadOnly Property Layer As ISHLayer
            Get
                Return New ISHLayer With {.Name = LayerName}
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name & " (" & RKVId & ", Gewerk " & GewerkID & ")"
        End Function
    End Class

    Public Class ISHGPolyLine
        Inherits ISHGBase
        Public Points As ISHPoint()
    End Class

    ''' <summary>
    ''' A single line, which the host keeps as a two-point polyline.
    ''' </summary>
    Public Class ISHGLinie
        Inherits ISHGPolyLine
    End Class
End Namespace

Namespace ISH.ISH2DEngine.ISHDocuments
    Public Class ISHGDocument
        Public ReadOnly GraphObjects As New ISHHashArrayList
        Public SelectedObjects As New ISHHashArrayList
    End Class
End Namespace

Namespace ISH.XMLStructure.XMLDocument.XMLEntities
    Public Class ISHGraphNode
        ''' <summary>
        ''' The element's attribute values by field name.
        ''' </summary>
        Public ReadOnly ThemeFieldValColl As New Dictionary(Of String, String)
    End Class
End Namespace

Namespace ISH.XMLStructure.XMLDocument
    Public Class XMLDoc
        ''' <summary>
        ''' The plan open in the host; the host sets it when the user switches plans.
        ''' </summary>
        Public Shared CurrentXMLDoc As XMLDoc
        Public GraphDoc As ISHGDocument
        Public XMLPath As String

        ''' <summary>
        ''' Reads a plan file; Nothing when it cannot be read.
        ''' </summary>
        Public Shared Function LoadFromXML(path As String, readOnlyMode As Boolean, withGraphics As Boolean, showProgress As Boolean) As XMLDoc
            Try
                Dim doc As New XMLDoc With {.XMLPath = path, .GraphDoc = New ISHGDocument}
                For Each e As XElement In XDocument.Load(path.Replace("\"c, IO.Path.DirectorySeparatorChar)).Root.Elements("Element")
                    Dim gb As ISHGBase
                    Select Case CStr(e.@Type)
                        Case "PolyLine" : gb = New ISHGPolyLine
                        Case "Linie" : gb = New ISHGLinie
                        Case Else : gb = New ISHGBase
                    End Select
                    gb.GewerkID = CInt(e.@GewerkID)
                    gb.RKVId = e.@RKVId
                    gb.Name = e.@Name
                    gb.LayerName = e.@Layer
                    gb.AcadLayer = If(e.@AcadLayer, "")
                    If TypeOf gb Is ISHGPolyLine Then
                        CType(gb, ISHGPolyLine).Points = (From p In e.@Points.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                                                          Let xy = p.Split(","c)
                                                          Select New ISHPoint(Double.Parse(xy(0), CultureInfo.InvariantCulture),
                                                                              Double.Parse(xy(1), CultureInfo.InvariantCulture))).ToArray()
                    End If
                    Dim node As New ISHGraphNode
                    For Each f As XElement In e.Elements("Field")
                        node.ThemeFieldValColl(f.@Name) = f.@Value
                    Next
                    gb.AttachedObjects = node
                    doc.GraphDoc.GraphObjects.Add(gb)
                Next
                Return doc
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
