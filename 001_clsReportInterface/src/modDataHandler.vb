Option Explicit On

Imports System.Data.SqlClient
Imports System.Text
Imports System.IO

Module modDataHandler

    ''' <summary>
    ''' Rebuilds the string from recognised keys only. Each ';' part is matched, lower-cased and
    ''' untrimmed, on the text before its first '=', and any other key is dropped. Integrated
    ''' Security is always written as True, and a user or password keeps only the text between the
    ''' first and second '='. For example, 'Provider=X;Data Source=S;UID=u;PWD=p' gives 'Data
    ''' Source=S;User ID=u;Password=p;Connection Timeout=0;'.
    ''' </summary>
    Public Function ParseConnectionString(ByVal strConnectionString As String)
        ' this fucntion will parse the connection string and remove unnecessary information

        Dim strResult As String
        strResult = ""

        For Each element As String In strConnectionString.Split(";")
            Select Case element.Split("=")(0).ToLower

                Case "data source", "initial catalog", "persist security info"
                    strResult &= element & ";"
                Case "integrated security"
                    strResult &= "Integrated Security=True;"
                Case "uid", "userid", "user id"
                    strResult &= "User ID=" & element.Split("=")(1) & ";"
                Case "pwd", "passwd", "password"
                    strResult &= "Password=" & element.Split("=")(1) & ";"
                Case Else
                    ' in all other cases do nothing
            End Select
        Next

        ' This should give us unlimited query/SP execution time for all required stuff
        strResult &= "Connection Timeout=0;"

        ParseConnectionString = strResult
        Exit Function

    End Function

    ''' <summary>
    ''' The connection string as the log may show it: the same keys without the password.
    ''' </summary>
    Public Function Hide_Password(ByVal strConnectionString As String) As String
        Dim objBuilder As New System.Data.Common.DbConnectionStringBuilder
        objBuilder.ConnectionString = strConnectionString
        objBuilder.Remove("Password")
        Hide_Password = objBuilder.ConnectionString
    End Function


    ''' <summary>
    ''' Runs a statement that returns no rows on Report_Info.SQLConn, which must already be open,
    ''' with no command time limit. A failure is logged, shown in a message box and passed on to
    ''' the caller.
    ''' </summary>
    Public Sub Execute_SQL(ByVal strSQL As String, ByVal Report_Info As Report_Stuff)
        Dim objCommand As SqlCommand

        Debug_to_Log("About to execute SQL '" & strSQL & "'", Report_Info)

        ' ** Execute the specified SQL.
        Try
            objCommand = New SqlCommand
            With objCommand
                .CommandType = CommandType.Text
                .Connection = Report_Info.SQLConn
                .CommandText = strSQL
                .CommandTimeout = 0
            End With

            objCommand.ExecuteNonQuery()

            Debug_to_Log("Executed SQL '" & strSQL & "'", Report_Info)

        Catch ex As Exception

            ' ** We had a problem executing the SQL.  Report the error.
            Debug_to_Log("Failed to execute SQL '" & strSQL & "'", Report_Info)
            MsgBox(ex.Message)
            ' Passing the error on skips the Dispose and GC.Collect below.
            Throw

        End Try

        ' ** Tidy up.
        objCommand.Dispose()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Fills the caller's DataSet from a query. The rewrite is literal and case-sensitive: 'WHERE
    ''' Active = True' becomes 'WHERE Active= 1', while 'Active=True' is left alone. On a failure
    ''' the caller's DataSet is set to Nothing, which callers test for.
    ''' </summary>
    Public Sub Get_Dataset(ByRef dsUse As DataSet, ByVal strSQL As String, ByVal Report_Info As Report_Stuff)
        Dim objDataAdapter As SqlDataAdapter

        Debug_to_Log("About to get dataset '" & strSQL & "'", Report_Info)

        ' ** Get the data.
        Try
            ' use replace to make access compliant with sql server
            objDataAdapter = New SqlDataAdapter(Replace(Replace(strSQL, " = False", "= 0"), " = True", "= 1"), Report_Info.SQLConn)

            ' ** Fill the dataset with the data specified.
            If Not IsNothing(objDataAdapter) Then
                Try
                    objDataAdapter.Fill(dsUse)
                Catch
                    ' A fill failure is shown here, then logged by the Catch below.
                    MsgBox("We got data for '" & strSQL & "', but couldn't fill the objdataadapter")
                    Throw
                End Try
            Else
                dsUse = Nothing
            End If

            Debug_to_Log("Got dataset '" & strSQL & "'", Report_Info)

            ' ** Tidy up.
            objDataAdapter.Dispose()
        Catch ex As Exception
            Debug_to_Log("Failed to get dataset '" & strSQL & "'", Report_Info)
            dsUse = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Index 2 of the restrictions is the table name; the other entries stay unset, so any catalog,
    ''' schema or type matches. The connection must be open, and any returned row gives True.
    ''' </summary>
    Public Function DoesTableExist(ByVal tblName As String, ByVal dbConn As SqlConnection) As Boolean

        Dim dt As DataTable
        Dim restrictions(3) As String
        Dim blnFound As Boolean

        restrictions(2) = tblName


        dt = dbConn.GetSchema("Tables", restrictions)
        If dt.Rows.Count = 0 Then
            blnFound = False
        Else
            blnFound = True
        End If

        dt.Dispose()
        DoesTableExist = blnFound

    End Function

    ''' <summary>
    ''' Appends one timestamped line per call, using month/day/year and a 12-hour clock, and opens
    ''' and closes the file each time; FileMode.Append creates a missing file. An error while
    ''' opening happens before the Try and reaches the caller.
    ''' </summary>
    Public Sub Debug_to_Log( _
        ByVal logMessage As String, _
        ByVal Report_Info As Report_Stuff)

        Dim Ws As FileStream
        ' Change message into Byte array for File Stream
        Dim strLogMessageText As String

        ' If no debug file - exit sub
        If Report_Info.DebugFile = "" Then Exit Sub

        strLogMessageText = Now.ToString("MM/dd/yyyy hh:mm:ss tt") & ": " & logMessage & vbCrLf

        Ws = New FileStream(Report_Info.DebugFile, FileMode.Append)

        Try
            Dim encoding As New UTF8Encoding
            Dim bytes As Byte() = encoding.GetBytes(strLogMessageText)

            Ws.Write(bytes, 0, bytes.Length)
            Ws.Close()
        Finally
            If Not Ws Is Nothing Then
                Ws.Dispose()
            End If
        End Try

    End Sub

End Module
