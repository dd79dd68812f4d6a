' The seed data file stands in for the wider system's database: the stand-in servers in
' ServerStandIns.vb read it (and the food-management stand-in writes it back) on every call.
' Its path is a setting: the appSettings value "FoodManagementDataFile", else
' FoodManagementData.xml beside the program.

Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Services.FoodManagement.BusinessObjects
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities

Namespace Global.TALMEBEX.StandIns

    ''' <summary>
    ''' The whole seed data file: one list per table.
    ''' </summary>
    <XmlRoot("FoodManagementData")>
    Public Class FoodManagementData

        Private Shared _filePath As String

        Public Property FoodRules() As New List(Of FoodRuleRow)
        Public Property Products() As New List(Of ProductRow)
        Public Property ParticipantProfiles() As New List(Of ParticipantProfileRow)
        Public Property ErrorMessages() As New List(Of cErrorMessage)
        Public Property Codes() As New List(Of CodeRow)
        Public Property SystemParameters() As New List(Of cSystemParameter)
        Public Property Permissions() As New List(Of UnitAccess)
        Public Property Staff() As New List(Of StaffRow)

        ''' <summary>
        ''' The data file's path. When not set: the appSettings value "FoodManagementDataFile"
        ''' (relative to the program's folder) when non-empty, else FoodManagementData.xml
        ''' beside the program.
        ''' </summary>
        Public Shared Property FilePath() As String
            Get
                If Not String.IsNullOrEmpty(_filePath) Then Return _filePath
                Dim setting As String = ConfigurationManager.AppSettings("FoodManagementDataFile")
                If String.IsNullOrEmpty(setting) Then setting = "FoodManagementData.xml"
                Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, setting))
            End Get
            Set(ByVal value As String)
                _filePath = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the data file afresh.
        ''' </summary>
        Public Shared Function Load() As FoodManagementData
            Dim dataFile As String = FilePath
            If Not File.Exists(dataFile) Then
                Throw New FileNotFoundException("The food-management seed data file was not found: " & dataFile, dataFile)
            End If
            Dim serializer As New XmlSerializer(GetType(FoodManagementData))
            Using stream As New FileStream(dataFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                Return DirectCast(serializer.Deserialize(stream), FoodManagementData)
            End Using
        End Function

        ''' <summary>
        ''' Writes the data file, indented.
        ''' </summary>
        Public Shared Sub Save(ByVal data As FoodManagementData)
            Dim serializer As New XmlSerializer(GetType(FoodManagementData))
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New UTF8Encoding(False)}
            Using writer As XmlWriter = XmlWriter.Create(FilePath, settings)
                serializer.Serialize(writer, data)
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' A product (food subcategory); Statewide False marks a local product.
    ''' </summary>
    Public Class ProductRow
        Public Property ID() As Guid
        Public Property Name() As String
        Public Property EffectiveDt() As Date
        Public Property EndDt() As Date
        Public Property Statewide() As Boolean
    End Class

    ''' <summary>
    ''' One code of a numbered code table.
    ''' </summary>
    Public Class CodeRow
        Public Property TableNr() As Integer
        Public Property Code() As String
        Public Property Description() As String
    End Class

    ''' <summary>
    ''' The rights on one view.
    ''' </summary>
    Public Class UnitAccess
        Implements IUnitAccess

        Public Property ViewName() As String
        Public Property CanAdd() As Boolean Implements IUnitAccess.CanAdd
        Public Property CanEdit() As Boolean Implements IUnitAccess.CanEdit
        Public Property CanDelete() As Boolean Implements IUnitAccess.CanDelete
    End Class

    ''' <summary>
    ''' A staff member; SignedIn marks the one the login stand-in reports.
    ''' </summary>
    Public Class StaffRow
        Public Property StfpID() As Guid
        Public Property Name() As String
        Public Property SignedIn() As Boolean
    End Class

End Namespace
