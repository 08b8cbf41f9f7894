' Field of a table: its values in each form (database, form, view, edit) and its HTML attributes
Public Class cField
    Public TblVar As String
    Public FldVar As String
    Public FldName As String
    ''' <summary>
    ''' This SQL expression is used in filters such as KeyFilter. It is [FldName] unless the table
    ''' passes a qualified expression.
    ''' </summary>
    Public FldExpression As String
    Public Visible As Boolean = True
    Public [ReadOnly] As Boolean = False
    Public FldIsDetailKey As Boolean = False
    Public UploadPath As String
    Public Upload As cUpload
    Public AdvancedSearch As New cAdvancedSearch

    ''' <summary>
    ''' Rows are rendered and saved from this value. The FormValue, QueryStringValue and DbValue
    ''' setters each overwrite it, so whichever was set last wins.
    ''' </summary>
    Public CurrentValue As Object
    Public EditValue As Object
    Public ViewValue As Object
    Public HrefValue As Object = ""
    Public TooltipValue As Object = ""
    Public CustomMsg As String = ""
    Public ViewCustomAttributes As String = ""
    Public EditCustomAttributes As String = ""
    Public LinkCustomAttributes As String = ""
    Public CellAttrs As New Dictionary(Of String, String)
    Public ViewAttrs As New Dictionary(Of String, String)
    Public EditAttrs As New Dictionary(Of String, String)
    Public LinkAttrs As New Dictionary(Of String, String)

    Private m_FormValue As Object
    Private m_QueryStringValue As Object
    Private m_DbValue As Object

    Public Sub New(ByVal tblVar As String, ByVal fldName As String, ByVal fldExpression As String)
        Me.TblVar = tblVar
        Me.FldVar = fldName
        Me.FldName = fldName
        Me.FldExpression = fldExpression
        ' This is the session key of the search value: table Company and field Phone give
        ' Travel_System_Centralized_Company_x_Phone.
        AdvancedSearch.SessionName = "Travel_System_Centralized_" & tblVar & "_x_" & fldName
    End Sub

    ' Phrase of this field in the language file: Table.Field.Name
    Private Function FldPhrase(ByVal name As String) As String
        ' Builds ids such as Company.Phone.Caption. A missing phrase gives an empty string.
        Return AspNetMaker9_Travel_System_Centralized.Language.Phrase(TblVar & "." & FldVar & "." & name)
    End Function

    Public ReadOnly Property FldCaption() As String
        Get
            Return FldPhrase("Caption")
        End Get
    End Property

    Public ReadOnly Property FldTitle() As String
        Get
            Return FldPhrase("Title")
        End Get
    End Property

    ' Caption of option i of a check box or radio field
    Public Function FldTagCaption(ByVal i As Integer) As String
        ' Option 1 looks up Table.Field.Tag1.
        Return FldPhrase("Tag" & i)
    End Function

    Public Property FormValue() As Object
        Get
            Return m_FormValue
        End Get
        Set(ByVal v As Object)
            m_FormValue = v
            CurrentValue = v
        End Set
    End Property

    Public Property QueryStringValue() As Object
        Get
            Return m_QueryStringValue
        End Get
        Set(ByVal v As Object)
            m_QueryStringValue = v
            CurrentValue = v
        End Set
    End Property

    Public Property DbValue() As Object
        Get
            Return m_DbValue
        End Get
        Set(ByVal v As Object)
            m_DbValue = v
            CurrentValue = v
        End Set
    End Property

    ' Puts the value into the new row, the default for an empty one, unless the field is skipped
    Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal value As Object, ByVal defaultValue As Object, ByVal skip As Boolean)
        ' A skipped field is left out of rs entirely, so cTable.Update, which builds its SET list
        ' from rs, does not write that column.
        If skip Then Exit Sub
        ' Nothing, DBNull and the empty string all take the default. Other values, such as 0 or
        ' False, are kept as given.
        If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then value = defaultValue
        rs(FldName) = value
    End Sub

    ' Value shown in a list cell
    Public ReadOnly Property ListViewValue() As String
        Get
            ' An empty view value is shown as a non-breaking space so that the list cell is never
            ' blank.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(ViewValue) Then Return "&nbsp;"
            Return Convert.ToString(ViewValue)
        End Get
    End Property

    ' Sort order of the list by this field, kept in the session
    Public Property Sort() As String
        Get
            ' The key is per table and field, for example
            ' Travel_System_Centralized_Company_Phone_Sort. When SortUrl finds ASC here, it offers
            ' DESC.
            Return Convert.ToString(AspNetMaker9_Travel_System_Centralized.ew_Session("Travel_System_Centralized_" & TblVar & "_" & FldVar & "_Sort"))
        End Get
        Set(ByVal v As String)
            AspNetMaker9_Travel_System_Centralized.ew_Session("Travel_System_Centralized_" & TblVar & "_" & FldVar & "_Sort") = v
        End Set
    End Property

    Public ReadOnly Property CellAttributes() As String
        Get
            Return AspNetMaker9_Travel_System_Centralized.ew_AttributesString(CellAttrs, "")
        End Get
    End Property

    Public ReadOnly Property ViewAttributes() As String
        Get
            Return AspNetMaker9_Travel_System_Centralized.ew_AttributesString(ViewAttrs, ViewCustomAttributes)
        End Get
    End Property

    Public ReadOnly Property EditAttributes() As String
        Get
            Return AspNetMaker9_Travel_System_Centralized.ew_AttributesString(EditAttrs, EditCustomAttributes)
        End Get
    End Property

    ' Attributes of the field's link, none when it has no link
    Public ReadOnly Property LinkAttributes() As String
        Get
            ' A field without a link gets no attributes at all. Otherwise the work is done on a
            ' copy, so href and title, which replace any entries of the same name, never stay in
            ' LinkAttrs.
            If AspNetMaker9_Travel_System_Centralized.ew_Empty(HrefValue) Then Return ""
            Dim attrs As New Dictionary(Of String, String)(LinkAttrs)
            attrs("href") = Convert.ToString(HrefValue)
            attrs("title") = Convert.ToString(TooltipValue)
            Return AspNetMaker9_Travel_System_Centralized.ew_AttributesString(attrs, LinkCustomAttributes)
        End Get
    End Property

    Public Sub ResetAttrs()
        ' Both the attribute dictionaries and the custom attribute strings are cleared, so nothing
        ' set earlier carries into the next render.
        CellAttrs.Clear()
        ViewAttrs.Clear()
        EditAttrs.Clear()
        LinkAttrs.Clear()
        ViewCustomAttributes = ""
        EditCustomAttributes = ""
        LinkCustomAttributes = ""
    End Sub
End Class

' Search value of a field, kept in the session
Public Class cAdvancedSearch
    Public SessionName As String
    Public SearchValue As Object = ""

    Public Sub Load()
        ' A missing session entry converts to an empty string.
        SearchValue = Convert.ToString(AspNetMaker9_Travel_System_Centralized.ew_Session(SessionName))
    End Sub

    Public Sub Save()
        AspNetMaker9_Travel_System_Centralized.ew_Session(SessionName) = SearchValue
    End Sub
End Class

' Uploaded file of a field: keep (Action 1), remove (2) or replace (3) the stored file
Public Class cUpload
    Public Index As Integer
    Public TblVar As String
    Public FldVar As String
    Public Message As String = ""
    Public DbValue As Object = DBNull.Value
    Public Value As Object = DBNull.Value
    Public Action As String = ""
    Public FileName As String = ""
    Public FileSize As Long = 0
    ''' <summary>
    ''' SetForm sets this, and it must be called before UploadFile.
    ''' </summary>
    Private Form As cFormObj

    Public Sub New(ByVal tblVar As String, ByVal fldVar As String)
        Me.TblVar = tblVar
        Me.FldVar = fldVar
    End Sub

    Private ReadOnly Property SessionName() As String
        Get
            ' The key is built from TblVar and FldVar. RestoreDbFromSession and RemoveFromSession
            ' use the same key with _Db appended.
            Return "Travel_System_Centralized_" & TblVar & "_" & FldVar & "_Upload"
        End Get
    End Property

    Public Sub SetForm(ByVal objForm As cFormObj)
        Form = objForm
    End Sub

    ' Reads the action and the posted file of the form
    Public Function UploadFile() As Boolean
        Try
            Action = Form.GetValue("a_" & FldVar)
            ' Value, FileName and FileSize are cleared first, so a post without a file leaves
            ' DBNull and no name instead of an earlier file.
            Value = DBNull.Value
            FileName = ""
            FileSize = 0
            Dim file As HttpPostedFile = Form.GetUploadedFile("x_" & FldVar)
            If file IsNot Nothing AndAlso file.FileName <> "" Then
                ' A zero-length file gives an empty array. The loop is then skipped, and Value is
                ' that empty array with FileName set.
                Dim data(file.ContentLength - 1) As Byte
                Dim read As Integer = 0
                ' Stream.Read may return fewer bytes than asked for, so reading goes on until the
                ' buffer is full.
                While read < data.Length
                    read += file.InputStream.Read(data, read, data.Length - read)
                End While
                Value = data
                ' GetFileName keeps only the name and drops any client-side folder path the
                ' browser sent.
                FileName = Path.GetFileName(file.FileName)
                FileSize = data.Length
            End If
            Return True
        Catch ex As Exception
            ' Any failure is kept in Message and reported as False instead of being thrown.
            Message = ex.Message
            Return False
        End Try
    End Function

    Public Sub SaveToSession()
        ' The order Action, Value, FileName, FileSize must match the indexes that
        ' RestoreFromSession reads.
        AspNetMaker9_Travel_System_Centralized.ew_Session(SessionName) = New Object() {Action, Value, FileName, FileSize}
    End Sub

    Public Sub RestoreFromSession()
        Dim saved As Object() = AspNetMaker9_Travel_System_Centralized.ew_Session(SessionName)
        ' If nothing was saved, all four members keep their current values.
        If saved Is Nothing Then Exit Sub
        Action = saved(0)
        Value = saved(1)
        FileName = saved(2)
        FileSize = saved(3)
    End Sub

    Public Sub RestoreDbFromSession()
        Dim saved As Object = AspNetMaker9_Travel_System_Centralized.ew_Session(SessionName & "_Db")
        ' If no _Db entry exists, DbValue keeps its current value.
        If saved IsNot Nothing Then DbValue = saved
    End Sub

    Public Sub RemoveFromSession()
        HttpContext.Current.Session.Remove(SessionName)
        HttpContext.Current.Session.Remove(SessionName & "_Db")
    End Sub

    ' Writes the file into the upload folder under the name given
    Public Sub SaveToFile(ByVal folder As String, ByVal newFileName As Object, ByVal overwrite As Boolean)
        Dim physicalFolder As String = AspNetMaker9_Travel_System_Centralized.ew_UploadPathEx(True, folder)
        Directory.CreateDirectory(physicalFolder)
        ' The name is appended to the folder directly, so the folder path has to end with a
        ' separator. Without overwrite, FileMode.CreateNew throws if the file already exists.
        Using stream As New FileStream(physicalFolder & Convert.ToString(newFileName), If(overwrite, FileMode.Create, FileMode.CreateNew))
            ' Value must hold a byte array, as UploadFile or RestoreFromSession leaves it.
            Dim data As Byte() = Value
            stream.Write(data, 0, data.Length)
        End Using
    End Sub
End Class
