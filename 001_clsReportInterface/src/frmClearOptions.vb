''' <summary>
''' A dialog for choosing which report selection to clear: one field, one table, or all optional
''' selections. The caller assigns a ClearInfo through ClearStuff before showing the form. Load
''' fills the combo from FieldName and TableName, and the OK or Cancel handler writes the answer
''' back into ClearType on that same object. Afterwards ClearType holds either the chosen item text
''' or "Cancel".
''' </summary>
Public Class frmClearOptions

    'This form was created to allow clearing of selection items on the web
    'report preview screen.  It's purpose was to allow clearing of only the
    'selected item while retaining values in other selectiion criteria.
    'Originally the clearing options were for:
    'All values
    'Current selection criteria (changed to show the name of the field for clarity</Added 11 APR 2008)
    'Table name (to include All optional selection).</Added 11 APR 2008)
    Public Class ClearInfo

        Private m_strType As String
        Private m_strFieldName As String
        Private m_strTableName As String

        Public Property ClearType() As String
            Get
                Return m_strType
            End Get
            Set(ByVal value As String)
                m_strType = value
            End Set
        End Property

        Public Property FieldName() As String
            Get
                Return m_strFieldName
            End Get
            Set(ByVal value As String)
                m_strFieldName = value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return m_strTableName
            End Get
            Set(ByVal value As String)
                m_strTableName = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Must be set through ClearStuff before the form loads; Load and both button handlers
    ''' dereference it and would throw NullReferenceException if it were Nothing.
    ''' </summary>
    Private passClearInfo As ClearInfo

    ''' <summary>
    ''' Returns the same reference that was assigned, so the answer written by the handlers is
    ''' visible to the caller.
    ''' </summary>
    Public Property ClearStuff() As ClearInfo
        Get
            Return passClearInfo
        End Get
        Set(ByVal value As ClearInfo)
            passClearInfo = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Copies the combo text, not an index, so ClearType becomes the field name, the table
        ' name, or "All optional selections". Closing with the title-bar box runs neither handler
        ' and leaves ClearType unchanged.
        passClearInfo.ClearType = cmbClearType.Text
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ' Escape also runs this handler, because this button is the form's CancelButton.
        passClearInfo.ClearType = "Cancel"
        Me.Close()
    End Sub

    Private Sub frmClearOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' An ordered string comparison, by character code under the default Option Compare Binary.
        ' For example, "Status" sorts above "**Z" because "S" comes after "*", so it is listed. An
        ' empty or Nothing FieldName compares as empty, sorts below, and only the table and
        ' all-selections items are added.
        If passClearInfo.FieldName > "**Z" Then
            cmbClearType.Items.Add(passClearInfo.FieldName)
        End If
        ' When TableName equals the listed field name, the same text appears twice.
        cmbClearType.Items.Add(passClearInfo.TableName)
        cmbClearType.Items.Add("All optional selections")
        ' Repeats the test above to choose the preselected item. Because the combo is a
        ' DropDownList, setting Text selects the matching entry: the field when it is listed,
        ' otherwise the table.
        If passClearInfo.FieldName > "**Z" Then
            cmbClearType.Text = passClearInfo.FieldName
        Else
            cmbClearType.Text = passClearInfo.TableName
        End If
    End Sub
End Class
