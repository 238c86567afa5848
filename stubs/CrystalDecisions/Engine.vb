' Stand-in for Crystal Reports' CrystalDecisions.CrystalReports.Engine: a report read from a small
' text file, whose state (summary, selection formula, parameter values, tables, subreports) is what
' exports and prints write. It renders no layout and reads no database.
Imports System.IO
Imports System.Linq
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Implements IDisposable
        Public ReadOnly Property FileName As String = ""
        Private Formula As String = ""
        Private _SummaryInfo As New SummaryInfo
        Private _DataDefinition As New DataDefinition
        Private _Database As New Database
        Private _ReportDefinition As New ReportDefinition
        Private ReadOnly _PrintOptions As New PrintOptions
        Private ReadOnly _ExportOptions As New ExportOptions
        Private Name As String = ""
        Private Connection As New ConnectionInfo

        ' Like Crystal, no part of the report is given until a report file is loaded (a subreport comes loaded with its main report).
        Private Function Loaded(Of T)(part As T) As T
            If _FileName = "" AndAlso Name = "" Then Throw New InvalidOperationException("Invalid report file path.")
            Return part
        End Function

        Public Property RecordSelectionFormula As String
            Get
                Return Loaded(Formula)
            End Get
            Set(value As String)
                Formula = Loaded(value)
            End Set
        End Property

        Public ReadOnly Property SummaryInfo As SummaryInfo
            Get
                Return Loaded(_SummaryInfo)
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                Return Loaded(_DataDefinition)
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return Loaded(_Database)
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return Loaded(_ReportDefinition)
            End Get
        End Property

        Public ReadOnly Property PrintOptions As PrintOptions
            Get
                Return Loaded(_PrintOptions)
            End Get
        End Property

        Public ReadOnly Property ExportOptions As ExportOptions
            Get
                Return Loaded(_ExportOptions)
            End Get
        End Property

        ' A report file holds one "Key=Value" line each (blank lines and lines starting with ' are skipped):
        '   Title=, Author=, Comments=, Formula= (record selection formula), Table=<name>,
        '   Parameter=<name>|<ParameterValueKind>|<prompt>|<default value>|...,  Current=<name>|<value>|...
        '   Subreport=<name>: the lines after it, up to the next Subreport=, describe that subreport.
        Public Sub Load(fileName As String, method As OpenReportMethod)
            ' The method argument is ignored; Crystal uses it to choose between opening the report
            ' file in place and opening a temporary copy.
            Dim lines = File.ReadAllLines(fileName)
            Close()
            Dim target = Me
            For Each line In lines
                If line.Trim() = "" OrElse line.StartsWith("'") Then Continue For
                Dim eq = line.IndexOf("="c)
                If eq < 1 Then Throw New InvalidDataException("Not a report file: " & fileName)
                Dim value = line.Substring(eq + 1), parts = value.Split("|"c)
                Select Case line.Substring(0, eq).Trim().ToLowerInvariant()
                    Case "title" : target._SummaryInfo.ReportTitle = value
                    Case "author" : target._SummaryInfo.ReportAuthor = value
                    Case "comments" : target._SummaryInfo.ReportComments = value
                    Case "formula" : target.Formula = value
                    Case "table" : target._Database.Tables.Add(New Table(value, target.Connection))
                    Case "subreport"
                        target = New ReportDocument With {.Name = value}
                        _ReportDefinition.Sections(0).ReportObjects.Add(New SubreportObject(value, target))
                    Case "parameter"
                        Dim p As New ParameterFieldDefinition(parts(0), target.Name,
                            CType([Enum].Parse(GetType(ParameterValueKind), parts(1), True), ParameterValueKind), parts(2))
                        For Each v In parts.Skip(3)
                            p.DefaultValues.Add(New ParameterDiscreteValue With {.Value = v})
                        Next
                        target._DataDefinition.ParameterFields.Add(p)
                        If target IsNot Me Then _DataDefinition.ParameterFields.Add(p)
                    Case "current"
                        Dim values As New ParameterValues
                        For Each v In parts.Skip(1)
                            values.Add(New ParameterDiscreteValue With {.Value = v})
                        Next
                        target._DataDefinition.ParameterFields(parts(0)).ApplyCurrentValues(values)
                    Case Else
                        Throw New InvalidDataException("Not a report file: " & fileName)
                End Select
            Next
            _FileName = fileName
        End Sub

        ' A subreport that OpenSubreport handed out stays in its main report as it was set up.
        Public Sub Close()
            If Name <> "" Then Return
            _FileName = ""
            Formula = ""
            _SummaryInfo = New SummaryInfo
            _DataDefinition = New DataDefinition
            _Database = New Database
            _ReportDefinition = New ReportDefinition
            Connection = New ConnectionInfo
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ' Crystal discards the data and the parameters' current values; they are set again after it.
        Public Sub Refresh()
            For Each p As ParameterFieldDefinition In DataDefinition.ParameterFields
                p.ApplyCurrentValues(New ParameterValues)
            Next
        End Sub

        ''' <summary>
        ''' Crystal returns a DataSourceConnections collection here; the stub returns a List of the
        ''' distinct connections its tables hold.
        ''' </summary>
        Public ReadOnly Property DataSourceConnections As List(Of IConnectionInfo)
            Get
                Return Database.Tables.Cast(Of Table).Select(Function(t) CType(t.LogOnInfo.ConnectionInfo, IConnectionInfo)).Distinct().ToList()
            End Get
        End Property

        Public Function OpenSubreport(subreportName As String) As ReportDocument
            For Each o As SubreportObject In ReportDefinition.ReportObjects
                If String.Equals(o.SubreportName, subreportName, StringComparison.OrdinalIgnoreCase) Then Return o.Report
            Next
            Throw New ArgumentException("Invalid subreport name: " & subreportName)
        End Function

        ' The report's state as (label, value) rows, the subreports' after the main report's.
        Private Function Rows() As List(Of String())
            Dim r As New List(Of String()) From {
                New String() {"Title", SummaryInfo.ReportTitle}, New String() {"Author", SummaryInfo.ReportAuthor},
                New String() {"Comments", SummaryInfo.ReportComments}, New String() {"Record selection formula", RecordSelectionFormula}}
            For Each p As ParameterFieldDefinition In DataDefinition.ParameterFields
                r.Add({"Parameter " & If(p.ReportName = "", "", p.ReportName & ".") & p.ParameterFieldName,
                       String.Join(", ", p.CurrentValues.Select(Function(v) CStr(v.Value)))})
            Next
            For Each t As Table In Database.Tables
                r.Add({"Table", t.Name})
            Next
            For Each o As SubreportObject In ReportDefinition.ReportObjects
                r.Add({"Subreport " & o.SubreportName & " record selection formula", o.Report.RecordSelectionFormula})
                For Each t As Table In o.Report.Database.Tables
                    r.Add({"Subreport " & o.SubreportName & " table", t.Name})
                Next
            Next
            Return r
        End Function

        Friend Function TextLines() As IEnumerable(Of String)
            Return Rows().Select(Function(x) x(0) & ": " & x(1))
        End Function

        ' The rendering laid out on pages of at most 48 lines of at most 90 characters.
        Private Function Pages() As List(Of List(Of String))
            Dim result As New List(Of List(Of String)) From {New List(Of String)}
            For Each line In TextLines()
                Dim rest = line
                Do
                    If result.Last().Count = 48 Then result.Add(New List(Of String))
                    result.Last().Add(Left(rest, 90))
                    rest = Mid(rest, 91)
                Loop While rest <> ""
            Next
            Return result
        End Function

        ' Prints to PrintOptions.PrinterName: there are no printers here, so each copy of the chosen
        ' pages (0 = from the first / to the last) is a new file <printer>-<n>.txt in the folder
        ' that the environment variable CRYSTAL_PRINT_DIR names.
        Public Sub PrintToPrinter(nCopies As Integer, collated As Boolean, startPageN As Integer, endPageN As Integer)
            Dim folder = Environment.GetEnvironmentVariable("CRYSTAL_PRINT_DIR")
            If folder = "" Then Throw New InvalidOperationException("No printer: CRYSTAL_PRINT_DIR names no folder.")
            Dim printer = If(PrintOptions.PrinterName = "", "Default", PrintOptions.PrinterName)
            For Each c In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c})
                printer = printer.Replace(c, "_"c)
            Next
            Dim all = Pages(), first = Math.Max(startPageN, 1), last = If(endPageN < 1, all.Count, Math.Min(endPageN, all.Count))
            ' The collated argument is ignored, and each copy is written as a separate file
            ' holding every chosen page in order, whereas Crystal sends the copies to the printer
            ' collated or not as asked.
            Dim text = String.Join(vbFormFeed, all.Skip(first - 1).Take(Math.Max(last - first + 1, 0)).Select(Function(p) String.Join(vbLf, p) & vbLf))
            Directory.CreateDirectory(folder)
            For copy = 1 To nCopies
                Dim n = 1
                Do While File.Exists(Path.Combine(folder, printer & "-" & n & ".txt"))
                    n += 1
                Loop
                File.WriteAllText(Path.Combine(folder, printer & "-" & n & ".txt"), text)
            Next
        End Sub

        ' Exports as ExportOptions say: to DestinationOptions' DiskFileName, or for HTML to the
        ' folder and file that the HTMLFormatOptions name.
        Public Sub Export()
            Dim html = TryCast(ExportOptions.FormatOptions, HTMLFormatOptions)
            Dim disk = TryCast(ExportOptions.DestinationOptions, DiskFileDestinationOptions)
            If html IsNot Nothing AndAlso (ExportOptions.ExportFormatType = ExportFormatType.HTML32 OrElse ExportOptions.ExportFormatType = ExportFormatType.HTML40) Then
                ' Made as the write will look for it: under Mono "\" separates folders in a file's path but not in a new relative folder's name.
                Directory.CreateDirectory(html.HTMLBaseFolderName.Replace("\"c, Path.DirectorySeparatorChar))
                ExportToDisk(ExportOptions.ExportFormatType, Path.Combine(html.HTMLBaseFolderName, html.HTMLFileName))
            ElseIf disk IsNot Nothing AndAlso disk.DiskFileName <> "" Then
                ExportToDisk(ExportOptions.ExportFormatType, disk.DiskFileName)
            Else
                Throw New InvalidOperationException("No export destination file given.")
            End If
        End Sub

        Public Sub ExportToDisk(formatType As ExportFormatType, fileName As String)
            Dim r = Rows()
            Select Case formatType
                Case ExportFormatType.PortableDocFormat
                    File.WriteAllBytes(fileName, Pdf())
                ' Crystal writes a binary .rpt file here; the stub writes its own text report file
                ' instead, in the format Load reads.
                Case ExportFormatType.CrystalReport
                    File.WriteAllLines(fileName, Definition())
                ' Word for Windows gets the same RTF text as the two RTF formats, where Crystal
                ' writes a .doc file.
                Case ExportFormatType.RichText, ExportFormatType.EditableRTF, ExportFormatType.WordForWindows
                    File.WriteAllText(fileName, "{\rtf1\ansi\deff0{\fonttbl{\f0 Helvetica;}}\f0\fs20" & vbLf &
                        String.Concat(TextLines().Select(Function(x) Rtf(x) & "\par" & vbLf)) & "}")
                Case ExportFormatType.HTML32, ExportFormatType.HTML40
                    Dim enc = Function(s As String) Net.WebUtility.HtmlEncode(s)
                    File.WriteAllText(fileName, "<html><head><title>" & enc(SummaryInfo.ReportTitle) & "</title></head><body><table>" & vbLf &
                        String.Concat(r.Select(Function(x) "<tr><th>" & enc(x(0)) & "</th><td>" & enc(x(1)) & "</td></tr>" & vbLf)) & "</table></body></html>")
                Case ExportFormatType.Xml
                    File.WriteAllText(fileName, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<Report>" & vbLf &
                        String.Concat(r.Select(Function(x) "<Field Name=""" & Security.SecurityElement.Escape(x(0)) & """>" & Security.SecurityElement.Escape(x(1)) & "</Field>" & vbLf)) & "</Report>" & vbLf)
                Case ExportFormatType.CharacterSeparatedValues
                    File.WriteAllLines(fileName, r.Select(Function(x) """" & x(0).Replace("""", """""") & """,""" & x(1).Replace("""", """""") & """"))
                Case ExportFormatType.Text
                    File.WriteAllLines(fileName, TextLines())
                ' Both Excel formats get tab-separated label and value lines, where Crystal writes
                ' a binary .xls workbook.
                Case ExportFormatType.TabSeperatedText, ExportFormatType.Excel, ExportFormatType.ExcelRecord
                    File.WriteAllLines(fileName, r.Select(Function(x) x(0) & vbTab & x(1).Replace(vbTab, " ")))
                Case Else
                    Throw New ArgumentException("No export format given.")
            End Select
        End Sub

        ' The report file (see Load) that gives back this report's current state.
        Private Function Definition() As List(Of String)
            Dim d As New List(Of String) From {"Title=" & SummaryInfo.ReportTitle, "Author=" & SummaryInfo.ReportAuthor, "Comments=" & SummaryInfo.ReportComments}
            For Each doc In {Me}.Concat(ReportDefinition.ReportObjects.Cast(Of SubreportObject).Select(Function(o) o.Report))
                If doc IsNot Me Then d.Add("Subreport=" & doc.Name)
                d.Add("Formula=" & doc.RecordSelectionFormula)
                For Each t As Table In doc.Database.Tables
                    d.Add("Table=" & t.Name)
                Next
                For Each p As ParameterFieldDefinition In doc.DataDefinition.ParameterFields
                    If p.ReportName <> doc.Name Then Continue For
                    d.Add("Parameter=" & String.Join("|", {p.ParameterFieldName, p.ParameterValueKind.ToString(), p.PromptText}.Concat(p.DefaultValues.Select(Function(v) CStr(v.Value)))))
                    d.Add("Current=" & String.Join("|", {p.ParameterFieldName}.Concat(p.CurrentValues.Select(Function(v) CStr(v.Value)))))
                Next
            Next
            Return d
        End Function

        Private Shared Function Rtf(s As String) As String
            Return String.Concat(s.Select(Function(c) If("\{}".Contains(c), "\" & c, If(AscW(c) > 127, "\u" & AscW(c) & "?", CStr(c)))))
        End Function

        ' A PDF 1.4 file: the pages as Helvetica text lines, the summary in the document information
        ' dictionary and in an XMP metadata packet, which carries its 2 KB of whitespace padding.
        Private Function Pdf() As Byte()
            Dim objects As New List(Of Byte()), latin = Text.Encoding.GetEncoding(28591)
            Dim all = Pages(), pageIds = Enumerable.Range(0, all.Count).Select(Function(i) 6 + 2 * i & " 0 R")
            Dim xmp = Text.Encoding.UTF8.GetBytes("<?xpacket begin=""" & ChrW(&HFEFF) & """ id=""W5M0MpCehiHzreSzNTczkc9d""?>" & vbLf &
                "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"">" & vbLf &
                "<rdf:Description rdf:about="""" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:pdf=""http://ns.adobe.com/pdf/1.3/"">" & vbLf &
                "<dc:format>application/pdf</dc:format>" & vbLf &
                "<dc:title><rdf:Alt><rdf:li xml:lang=""x-default"">" & Security.SecurityElement.Escape(SummaryInfo.ReportTitle) & "</rdf:li></rdf:Alt></dc:title>" & vbLf &
                "<dc:creator><rdf:Seq><rdf:li>" & Security.SecurityElement.Escape(SummaryInfo.ReportAuthor) & "</rdf:li></rdf:Seq></dc:creator>" & vbLf &
                "<dc:description><rdf:Alt><rdf:li xml:lang=""x-default"">" & Security.SecurityElement.Escape(SummaryInfo.ReportComments) & "</rdf:li></rdf:Alt></dc:description>" & vbLf &
                "<pdf:Producer>CrystalDecisions stand-in</pdf:Producer>" & vbLf &
                "</rdf:Description></rdf:RDF></x:xmpmeta>" & vbLf &
                String.Concat(Enumerable.Repeat(New String(" "c, 99) & vbLf, 21)) & "<?xpacket end=""w""?>")
            Dim add = Sub(s As String) objects.Add(latin.GetBytes(s))
            add("<< /Type /Catalog /Pages 2 0 R /Metadata 3 0 R >>")
            add("<< /Type /Pages /Kids [" & String.Join(" ", pageIds) & "] /Count " & all.Count & " >>")
            objects.Add(latin.GetBytes("<< /Type /Metadata /Subtype /XML /Length " & xmp.Length & " >>" & vbLf & "stream" & vbLf).
                Concat(xmp).Concat(latin.GetBytes(vbLf & "endstream")).ToArray())
            add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            add("<< /Title " & PdfString(SummaryInfo.ReportTitle) & " /Author " & PdfString(SummaryInfo.ReportAuthor) &
                " /Subject " & PdfString(SummaryInfo.ReportComments) & " /Producer (CrystalDecisions stand-in) >>")
            For Each page In all
                Dim content = "BT /F1 10 Tf 14 TL 50 760 Td" & vbLf & String.Concat(page.Select(Function(l) PdfString(l) & " Tj T*" & vbLf)) & "ET"
                add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 4 0 R >> >> /Contents " & objects.Count + 2 & " 0 R >>")
                add("<< /Length " & latin.GetByteCount(content) & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream")
            Next
            Dim out As New MemoryStream, offsets As New List(Of Long)
            Dim put = Sub(b As Byte()) out.Write(b, 0, b.Length)
            put(latin.GetBytes("%PDF-1.4" & vbLf & "%" & ChrW(&HE2) & ChrW(&HE3) & ChrW(&HCF) & ChrW(&HD3) & vbLf))
            For i = 0 To objects.Count - 1
                offsets.Add(out.Position)
                put(latin.GetBytes(i + 1 & " 0 obj" & vbLf))
                put(objects(i))
                put(latin.GetBytes(vbLf & "endobj" & vbLf))
            Next
            Dim xref = out.Position
            put(latin.GetBytes("xref" & vbLf & "0 " & objects.Count + 1 & vbLf & "0000000000 65535 f " & vbLf &
                String.Concat(offsets.Select(Function(o) o.ToString("D10") & " 00000 n " & vbLf)) &
                "trailer" & vbLf & "<< /Size " & objects.Count + 1 & " /Root 1 0 R /Info 5 0 R >>" & vbLf &
                "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf))
            Return out.ToArray()
        End Function

        ' A PDF literal string in WinAnsi (Latin-1) bytes, escaped; other characters become '?'.
        Private Shared Function PdfString(s As String) As String
            Return "(" & String.Concat(s.Select(Function(c) If("\()".Contains(c), "\" & c,
                If(AscW(c) >= 32 AndAlso AscW(c) < 127, CStr(c), If(AscW(c) > 159 AndAlso AscW(c) < 256, "\" & Convert.ToString(AscW(c), 8), "?"))))) & ")"
        End Function
    End Class

    Public Class SummaryInfo
        Public Property ReportTitle As String = ""
        Public Property ReportAuthor As String = ""
        Private Comments As String = ""

        ' Crystal reads comments set to Nothing (a host's unset text) as empty.
        Public Property ReportComments As String
            Get
                Return Comments
            End Get
            Set(value As String)
                Comments = If(value, "")
            End Set
        End Property
    End Class

    Public Class PrintOptions
        ''' <summary>
        ''' Only the printer name is kept; Crystal's PrintOptions also carries paper size,
        ''' orientation and margin settings.
        ''' </summary>
        Public Property PrinterName As String = ""
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
    End Class

    Public Class FieldDefinitions
        Inherits CollectionBase
    End Class

    Public Class ParameterFieldDefinitions
        Inherits FieldDefinitions

        Default Public ReadOnly Property Item(index As Integer) As ParameterFieldDefinition
            Get
                Return CType(InnerList(index), ParameterFieldDefinition)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As ParameterFieldDefinition
            Get
                For Each p As ParameterFieldDefinition In InnerList
                    If String.Equals(p.ParameterFieldName, name, StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw New ArgumentException("Invalid parameter field name: " & name)
            End Get
        End Property

        Friend Sub Add(p As ParameterFieldDefinition)
            InnerList.Add(p)
        End Sub
    End Class

    ' ReportName is the subreport the parameter belongs to, "" for the main report.
    Public Class ParameterFieldDefinition
        Public ReadOnly Property ParameterFieldName As String
        Public ReadOnly Property ReportName As String
        Public ReadOnly Property ParameterValueKind As ParameterValueKind
        Public ReadOnly Property PromptText As String
        Public ReadOnly Property DefaultValues As New ParameterValues
        Private ReadOnly Current As New List(Of ParameterDiscreteValue)

        Friend Sub New(name As String, reportName As String, kind As ParameterValueKind, prompt As String)
            ParameterFieldName = name
            Me.ReportName = reportName
            ParameterValueKind = kind
            PromptText = prompt
        End Sub

        Public ReadOnly Property FormulaName As String
            Get
                Return "{?" & ParameterFieldName & "}"
            End Get
        End Property

        ' A copy: changes take effect through ApplyCurrentValues.
        Public ReadOnly Property CurrentValues As ParameterValues
            Get
                Dim values As New ParameterValues
                Current.ForEach(AddressOf values.Add)
                Return values
            End Get
        End Property

        Public Sub ApplyCurrentValues(values As ParameterValues)
            Current.Clear()
            Current.AddRange(values)
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits CollectionBase

        Default Public ReadOnly Property Item(index As Integer) As Table
            Get
                Return CType(InnerList(index), Table)
            End Get
        End Property

        Friend Sub Add(t As Table)
            InnerList.Add(t)
        End Sub

        Public Sub Dispose()
            Clear()
        End Sub
    End Class

    ' The table's logon is kept as given; TestConnectivity answers from it, as no database is read.
    Public Class Table
        Public ReadOnly Property Name As String
        ''' <summary>
        ''' Location is only stored and nothing here reads it, whereas in Crystal setting it points
        ''' the table at another database table.
        ''' </summary>
        Public Property Location As String
        Public ReadOnly Property LogOnInfo As TableLogOnInfo

        Friend Sub New(name As String, connection As ConnectionInfo)
            Me.Name = name
            Location = name
            LogOnInfo = New TableLogOnInfo With {.ConnectionInfo = connection}
        End Sub

        Public Sub ApplyLogOnInfo(info As TableLogOnInfo)
            _LogOnInfo = info
        End Sub

        Public Function TestConnectivity() As Boolean
            Dim c = LogOnInfo.ConnectionInfo
            Return c.ServerName <> "" AndAlso c.DatabaseName <> "" AndAlso (c.IntegratedSecurity OrElse c.UserID <> "")
        End Function
    End Class

    ' The stand-in lays out no report objects but subreports, all in one section.
    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections
        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Return Sections(0).ReportObjects
            End Get
        End Property
    End Class

    Public Class Sections
        Inherits CollectionBase

        Friend Sub New()
            InnerList.Add(New Section)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Section
            Get
                Return CType(InnerList(index), Section)
            End Get
        End Property
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits CollectionBase

        Default Public ReadOnly Property Item(index As Integer) As ReportObject
            Get
                Return CType(InnerList(index), ReportObject)
            End Get
        End Property

        Friend Sub Add(o As ReportObject)
            InnerList.Add(o)
        End Sub
    End Class

    Public MustInherit Class ReportObject
        Public MustOverride ReadOnly Property Kind As ReportObjectKind
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public ReadOnly Property SubreportName As String
        Friend ReadOnly Report As ReportDocument

        Friend Sub New(name As String, report As ReportDocument)
            SubreportName = name
            Me.Report = report
        End Sub

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.SubreportObject
            End Get
        End Property

        Public Function OpenSubreport(subreportName As String) As ReportDocument
            If Not String.Equals(subreportName, Me.SubreportName, StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Invalid subreport name: " & subreportName)
            Return Report
        End Function
    End Class
End Namespace
