' Publishes extra window data from table T_EKZ_FENSTERZUSATZ to the plug-in manager, for the
' graphic objects of a document whose GewerkID equals EKZMain.FeGewerkId. PublishData gathers
' those objects' RKVIds, queries the data source for matching rows and publishes each row's aufbau
' and baujahr values under the "GarlaRen.LROOEDataCollector" key "KU". Rows sent by the previous
' call stay in a static list and are first republished with no properties before the new set goes
' out. PublishAll simply delegates to PublishData, and the Supports flags report which entry
' points work.
Imports ISH.XMLStructure.XMLDocument
Imports ISH.XMLStructure
Imports ISH.PlugInLib

Namespace Energiekennzhlen
Public Class ElementInfoProvider
    Implements IElementsDataProvider
    Dim m_PManager As PlugInManager
    Dim m_ds As ISHDataSource
    ''' <summary>
    ''' Leaves the manager and data source unset, so PublishData needs the two-argument constructor
    ''' to do any work.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal PManager As PlugInManager, ByVal ds As ISHDataSource)
        m_PManager = PManager
        m_ds = ds
    End Sub

    Public ReadOnly Property Name As String Implements ISH.XMLStructure.IElementsDataProvider.Name
        Get
            Return "EKZWindowData"
        End Get
    End Property

    Public ReadOnly Property ProvidedName As String Implements ISH.XMLStructure.IElementsDataProvider.ProvidedName
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ProvidedName2 As String Implements ISH.XMLStructure.IElementsDataProvider.ProvidedName2
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ProvidedName3 As String Implements ISH.XMLStructure.IElementsDataProvider.ProvidedName3
        Get
            Return String.Empty
        End Get
    End Property


    Public Function PublishAll(ByVal Doc As XMLDoc) As Integer Implements IElementsDataProvider.PublishAll

        Return (PublishData(Doc))
    End Function

    Public Function PublishData(ByVal Doc As XMLDoc) As Integer Implements IElementsDataProvider.PublishData
        Try
            ' A Static local in an instance method lasts across calls on this instance and holds
            ' the rows published by the previous call.
            Static PublishedIDs As New List(Of DataRow)


            Dim newpublishedIDs As IEnumerable(Of ISH.ISH2DEngine.ISHGraphObjects.ISHGBase)
            Dim rkvids As String = ""
            newpublishedIDs = From base As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In Doc.GraphDoc.GraphObjects _
                              Where base.GewerkID = EKZMain.FeGewerkId
            For Each item As ISH.ISH2DEngine.ISHGraphObjects.ISHGBase In newpublishedIDs
                ' Quotes each id and doubles embedded single quotes, so ids A and O'B build
                ' "'A','O''B',".
                rkvids &= "'" & Replace(item.RKVId, "'", "''") & "',"
            Next

            ' Drops the trailing comma, giving "'A','O''B'" for the example.
            rkvids = rkvids.TrimEnd(","c)


            ' Republishes every previous id with Nothing as data before the new rows are sent,
            ' even when the new query finds the same ids.
            For Each item As DataRow In PublishedIDs
                m_PManager.PublishInformation("GarlaRen.LROOEDataCollector", "KU", CStr(item("rkv_id")), Nothing)
            Next


            PublishedIDs.Clear()

            'Daten für die RKV_Ids einfügen
            If rkvids <> String.Empty Then
                Dim dt As DataTable
                Dim sqqString As String = "SELECT * FROM  T_EKZ_FENSTERZUSATZ WHERE RKV_ID in (@rkvids)"
                ' Splices the quoted list into the IN clause, for example WHERE RKV_ID in
                ' ('A','O''B').
                sqqString = sqqString.Replace("@rkvids", rkvids)
                dt = m_ds.RunQuery(sqqString)


                For Each row In dt.Rows
                    Dim d As New Dictionary(Of String, ISH.PropertyValue)
                    Dim p As ISH.PropertyValue

                    ' Each property is keyed in the dictionary by its name and grouped under the
                    ' category "EKZ Fensterdaten".
                    p = New ISH.PropertyValue("EKZFeAufbau", row("aufbau").ToString, "Aufbau", "EKZ Fensterdaten", "", GetType(String).FullName)
                    d.Add(p.Name, p)
                    p = New ISH.PropertyValue("EKZFeBaujahr", row("baujahr").ToString, "Baujahr", "EKZ Fensterdaten", "", GetType(String).FullName)
                    d.Add(p.Name, p)
                    m_PManager.PublishInformation("GarlaRen.LROOEDataCollector", "KU", CStr(row("RKV_Id")), d)
                    ' Keeping the row lets the next call reset this id.
                    PublishedIDs.Add(row)
                Next

            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function PublishData(data As IList) As Integer Implements IElementsDataProvider.PublishData
        Throw New NotImplementedException()
    End Function

    Public Function QueryData(ByVal Doc As XMLDoc) As Object Implements IElementsDataProvider.QueryData
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Matches the list-based PublishData overload, which only throws.
    ''' </summary>
    Public ReadOnly Property SupportsPublishDataByData As Boolean Implements IElementsDataProvider.SupportsPublishDataByData
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsPublishDataByDoc As Boolean Implements IElementsDataProvider.SupportsPublishDataByDoc
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsPulishAll As Boolean Implements IElementsDataProvider.SupportsPulishAll
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsQuery As Boolean Implements IElementsDataProvider.SupportsQuery
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
