' Stand-in for Crystal Reports' CrystalDecisions.Shared: logon, parameter values and export options.
Namespace CrystalDecisions.[Shared]

    Public Enum OpenReportMethod
        OpenReportByDefault
        OpenReportByTempCopy
    End Enum

    Public Enum ReportObjectKind
        SubreportObject
    End Enum

    Public Enum ParameterValueKind
        NumberParameter
        BooleanParameter
        DateParameter
        StringParameter
    End Enum

    ' The order is Crystal's: frmViewReport picks a format by its position in the list of values.
    Public Enum ExportFormatType
        NoFormat
        CrystalReport
        RichText
        WordForWindows
        Excel
        PortableDocFormat
        HTML32
        HTML40
        ExcelRecord
        Text
        CharacterSeparatedValues
        TabSeperatedText
        EditableRTF
        Xml
    End Enum

    Public Enum ExportDestinationType
        DiskFile
    End Enum

    Public Enum ConnectionInfoType
        CRQE
    End Enum

    Public Interface IConnectionInfo
        Sub SetConnection(server As String, database As String, integratedSecurity As Boolean)
        Sub SetConnection(server As String, database As String, user As String, password As String)
    End Interface

    Public Class ConnectionInfo
        Implements IConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
        Public Property IntegratedSecurity As Boolean
        Public Property AllowCustomConnection As Boolean
        Public Property Type As ConnectionInfoType

        Public Sub SetConnection(server As String, database As String, integratedSecurity As Boolean) Implements IConnectionInfo.SetConnection
            ServerName = server
            DatabaseName = database
            Me.IntegratedSecurity = integratedSecurity
        End Sub

        Public Sub SetConnection(server As String, database As String, user As String, password As String) Implements IConnectionInfo.SetConnection
            SetConnection(server, database, False)
            UserID = user
            Me.Password = password
        End Sub
    End Class

    ''' <summary>
    ''' Holds only ConnectionInfo in this stub, whereas Crystal's TableLogOnInfo also carries the
    ''' table name.
    ''' </summary>
    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Class TableLogOnInfos
        Inherits Collections.ObjectModel.Collection(Of TableLogOnInfo)
    End Class

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    Public Class ParameterValues
        Inherits Collections.ObjectModel.Collection(Of ParameterDiscreteValue)
    End Class

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String = ""
    End Class

    ''' <summary>
    ''' Empty in this stub, whereas Crystal's class holds the folder path, profile and password.
    ''' </summary>
    Public Class ExchangeFolderDestinationOptions
    End Class

    Public Class MicrosoftMailDestinationOptions
    End Class

    ''' <summary>
    ''' Empty in this stub, unlike Crystal's class, which holds the page range to export
    ''' (UsePageRange, FirstPageNumber, LastPageNumber).
    ''' </summary>
    Public Class PdfRtfWordFormatOptions
    End Class

    ''' <summary>
    ''' Empty in this stub, whereas Crystal's ExcelFormatOptions has settings such as column widths.
    ''' </summary>
    Public Class ExcelFormatOptions
    End Class

    Public Class HTMLFormatOptions
        Public Property HTMLBaseFolderName As String = ""
        Public Property HTMLFileName As String = ""
        Public Property HTMLEnableSeparatedPages As Boolean
        Public Property HTMLHasPageNavigator As Boolean
        Public Property FirstPageNumber As Integer
        Public Property LastPageNumber As Integer
    End Class

    ' ExportDestinationOptions is the older name of DestinationOptions.
    Public Class ExportOptions
        Public Property ExportFormatType As ExportFormatType
        Public Property ExportDestinationType As ExportDestinationType
        Public Property DestinationOptions As Object
        Public Property FormatOptions As Object

        Public Property ExportDestinationOptions As Object
            Get
                Return DestinationOptions
            End Get
            Set(value As Object)
                DestinationOptions = value
            End Set
        End Property
    End Class
End Namespace
