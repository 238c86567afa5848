''' <summary>
''' Describes one web document as stored values: its type, the entity it belongs to, its file name
''' and type, a comment and an ID. Report_Info links it to a Report_Stuff, which starts as Nothing,
''' so code that reads report settings through it must assign one first. The properties only store
''' and return values, with no checks or side effects.
''' </summary>
Public Class WebDocument_Stuff

    Private m_WebDocumentType As String
    Private m_EntityRef As String
    ''' <summary>
    ''' Independent of Report_Stuff.EntityID; setting either one leaves the other unchanged.
    ''' </summary>
    Private m_EntityID As String
    Private m_EntityType As String
    Private m_FileName As String
    Private m_FileType As String
    ''' <summary>
    ''' Starts as Nothing, because no Report_Stuff is created here.
    ''' </summary>
    Private m_Report_Info As Report_Stuff
    Private m_Comment As String
    Private m_WebDocumentID As String

    Public Property WebDocumentType() As String
        Get
            WebDocumentType = m_WebDocumentType
        End Get
        Set(ByVal Value As String)
            m_WebDocumentType = Value
        End Set
    End Property

    Public Property EntityRef() As String
        Get
            EntityRef = m_EntityRef
        End Get
        Set(ByVal Value As String)
            m_EntityRef = Value
        End Set
    End Property

    Public Property EntityID() As String
        Get
            EntityID = m_EntityID
        End Get
        Set(ByVal Value As String)
            m_EntityID = Value
        End Set
    End Property

    Public Property EntityType() As String
        Get
            EntityType = m_EntityType
        End Get
        Set(ByVal Value As String)
            m_EntityType = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            FileName = m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property

    Public Property FileType() As String
        Get
            FileType = m_FileType
        End Get
        Set(ByVal Value As String)
            m_FileType = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the reference, so edits made through Report_Info change the caller's
    ''' Report_Stuff too.
    ''' </summary>
    Public Property Report_Info() As Report_Stuff
        Get
            Report_Info = m_Report_Info
        End Get
        Set(ByVal Value As Report_Stuff)
            m_Report_Info = Value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Comment = m_Comment
        End Get
        Set(ByVal Value As String)
            m_Comment = Value
        End Set
    End Property

    Public Property WebDocumentID() As String
        Get
            WebDocumentID = m_WebDocumentID
        End Get
        Set(ByVal Value As String)
            m_WebDocumentID = Value
        End Set
    End Property

End Class
