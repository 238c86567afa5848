''' <summary>
''' Holds the settings for one report run as plain get/set pairs over private fields, with no checks
''' or side effects beyond storing the value. Callers fill an instance before showing frmConfirm.
''' That form reads Application for its title and ConfirmationMessage for its prompt, then writes
''' ConfirmationResult when Yes or No is clicked. WebDocument_Stuff keeps a reference to one
''' instance in Report_Info, so the same object can be read and changed from either side. Only the
''' report document and the SQL connection start as live objects; every string starts as Nothing,
''' and numbers and flags start at zero or False.
''' </summary>
Public Class Report_Stuff
    Private m_Application As String
    Private m_ReportName As String
    ''' <summary>
    ''' Starts at 0, not 1, until a caller sets it, and the setter takes any Integer as is,
    ''' including zero or negative counts.
    ''' </summary>
    Private m_Copies As Integer          'number of copies of report to be printed
    Private m_OutputType As String       'printer/preview
    Private m_OutputDestination As String  'the printer name if printer
    Private m_ReportGroup As String      'Maybe needs to be object
    ''' <summary>
    ''' Kept apart from m_FriendlySelectSQL and m_BaseReportSelectSQL; setting one of these never
    ''' changes the others.
    ''' </summary>
    Private m_SelectSQL As String
    Private m_FriendlySelectSQL As String
    Private m_Parameters As String
    Private m_AutoSQL As String
    ''' <summary>
    ''' The three connection strings are stored independently, and none of them is copied into m_cn
    ''' by this class.
    ''' </summary>
    Private m_ConnectionString As String
    Private m_ConnectionStringParsed As String
    Private m_ConnectionStringSys As String
    Private m_ReportLocation As String
    Private m_CustomReportLocation As String
    Private m_UserID As String
    Private m_ReportUseID As String
    Private m_OutputOptions As String
    ''' <summary>
    ''' Created with New when the object is built, so ReportObject returns Nothing only if a caller
    ''' assigns Nothing through the setter.
    ''' </summary>
    Private m_ReportObject As New CrystalDecisions.CrystalReports.Engine.ReportDocument
    ''' <summary>
    ''' Created with no connection string and not opened; the caller must configure and open it
    ''' before use.
    ''' </summary>
    Private m_cn As New SqlClient.SqlConnection
    Private m_DebugFile As String
    ''' <summary>
    ''' Shown as the label text of frmConfirm when that form loads.
    ''' </summary>
    Private m_ConfirmationMessage As String
    ''' <summary>
    ''' Stays False until frmConfirm's Yes button sets it True, and No also writes False. A False
    ''' value therefore can't tell a No answer from a dialog that was never answered.
    ''' </summary>
    Private m_ConfirmationResult As Boolean
    ''' <summary>
    ''' Defaults to False; nothing in this class reads or acts on it.
    ''' </summary>
    Private m_AutoRun As Boolean
    Private m_BaseReportSelectSQL As String
    ''' <summary>
    ''' Separate from WebDocument_Stuff's WebDocumentID, EntityID and EntityType; neither class
    ''' copies values between them.
    ''' </summary>
    Private m_WebDocumentID As String
    Private m_EntityID As String
    Private m_EntityType As String


    ''' <summary>
    ''' Read by frmConfirm as its window title.
    ''' </summary>
    Public Property Application() As String
        Get
            Application = m_Application
        End Get
        Set(ByVal Value As String)
            m_Application = Value
        End Set
    End Property
    Public Property ReportName() As String
        Get
            ReportName = m_ReportName
        End Get
        Set(ByVal Value As String)
            m_ReportName = Value
        End Set
    End Property

    Public Property Copies() As Integer
        Get
            Copies = m_Copies
        End Get
        Set(ByVal Value As Integer)
            m_Copies = Value
        End Set
    End Property

    Public Property OutputType() As String
        Get
            OutputType = m_OutputType
        End Get
        Set(ByVal Value As String)
            m_OutputType = Value
        End Set
    End Property

    Public Property OutputDestination() As String
        Get
            OutputDestination = m_OutputDestination
        End Get
        Set(ByVal Value As String)
            m_OutputDestination = Value
        End Set
    End Property

    Public Property ReportGroup() As String
        Get
            ReportGroup = m_ReportGroup
        End Get
        Set(ByVal Value As String)
            m_ReportGroup = Value
        End Set
    End Property

    Public Property SelectSQL() As String
        Get
            SelectSQL = m_SelectSQL
        End Get
        Set(ByVal Value As String)
            m_SelectSQL = Value
        End Set
    End Property

    Public Property FriendlySelectSQL() As String
        Get
            FriendlySelectSQL = m_FriendlySelectSQL
        End Get
        Set(ByVal Value As String)
            m_FriendlySelectSQL = Value
        End Set
    End Property

    Public Property Parameters() As String
        Get
            Parameters = m_Parameters
        End Get
        Set(ByVal Value As String)
            m_Parameters = Value
        End Set
    End Property

    Public Property AutoSQL() As String
        Get
            AutoSQL = m_AutoSQL
        End Get
        Set(ByVal Value As String)
            m_AutoSQL = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            ConnectionString = m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Public Property ConnectionStringParsed() As String
        Get
            ConnectionStringParsed = m_ConnectionStringParsed
        End Get
        Set(ByVal Value As String)
            m_ConnectionStringParsed = Value
        End Set
    End Property

    Public Property ConnectionStringSys() As String
        Get
            ConnectionStringSys = m_ConnectionStringSys
        End Get
        Set(ByVal Value As String)
            m_ConnectionStringSys = Value
        End Set
    End Property

    Public Property ReportLocation() As String
        Get
            ReportLocation = m_ReportLocation
        End Get
        Set(ByVal Value As String)
            m_ReportLocation = Value
        End Set
    End Property

    Public Property CustomReportLocation() As String
        Get
            CustomReportLocation = m_CustomReportLocation
        End Get
        Set(ByVal Value As String)
            m_CustomReportLocation = Value
        End Set
    End Property

    Public Property UserID() As String
        Get
            UserID = m_UserID
        End Get
        Set(ByVal Value As String)
            m_UserID = Value
        End Set
    End Property

    Public Property ReportUseID() As String
        Get
            ReportUseID = m_ReportUseID
        End Get
        Set(ByVal Value As String)
            m_ReportUseID = Value
        End Set
    End Property

    Public Property OutputOptions() As String
        Get
            OutputOptions = m_OutputOptions
        End Get
        Set(ByVal Value As String)
            m_OutputOptions = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the reference it is given, so the caller and this object share one
    ''' ReportDocument.
    ''' </summary>
    Public Property ReportObject() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Get
            ReportObject = m_ReportObject
        End Get
        Set(ByVal Value As CrystalDecisions.CrystalReports.Engine.ReportDocument)
            m_ReportObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes m_cn under a different name; this class never opens, closes or disposes the
    ''' connection it holds.
    ''' </summary>
    Public Property SQLConn() As SqlClient.SqlConnection
        Get
            SQLConn = m_cn
        End Get
        Set(ByVal Value As SqlClient.SqlConnection)
            m_cn = Value
        End Set
    End Property

    Public Property DebugFile() As String
        Get
            DebugFile = m_DebugFile
        End Get
        Set(ByVal Value As String)
            m_DebugFile = Value
        End Set
    End Property

    Public Property ConfirmationMessage() As String
        Get
            ConfirmationMessage = m_ConfirmationMessage
        End Get
        Set(ByVal Value As String)
            m_ConfirmationMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by frmConfirm's buttons through the shared reference, so read it on the same
    ''' instance that was passed to frmConfirm.Report_Info.
    ''' </summary>
    Public Property ConfirmationResult() As Boolean
        Get
            ConfirmationResult = m_ConfirmationResult
        End Get
        Set(ByVal value As Boolean)
            m_ConfirmationResult = value
        End Set
    End Property


    Public Property AutoRun() As Boolean
        Get
            AutoRun = m_AutoRun
        End Get
        Set(ByVal value As Boolean)
            m_AutoRun = value
        End Set
    End Property


    Public Property BaseReportSelectSQL() As String
        Get
            BaseReportSelectSQL = m_BaseReportSelectSQL
        End Get
        Set(ByVal value As String)
            m_BaseReportSelectSQL = value
        End Set
    End Property

    Public Property WebDocumentID() As String
        Get
            WebDocumentID = m_WebDocumentID
        End Get
        Set(ByVal value As String)
            m_WebDocumentID = value
        End Set
    End Property


    Public Property EntityID() As String
        Get
            EntityID = m_EntityID
        End Get
        Set(ByVal value As String)
            m_EntityID = value
        End Set
    End Property

    Public Property EntityType() As String
        Get
            EntityType = m_EntityType
        End Get
        Set(ByVal value As String)
            m_EntityType = value
        End Set
    End Property

End Class
