''' <summary>
''' Splits a reply of the servlet server (and a feed line) into records and fields. This is the one
''' definition of the reply format, which stubs/ServletServer also writes with these separators:
''' records are separated by "~" and the fields of a record by "|". Record 0 is the status record
''' (field 0 the status, "0" for success and "1" for failure, field 1 the message); a table reply
''' holds its column names in record 2 and its data rows from record 3 on.
''' </summary>
Public Class RecordHelper
    Public Const RECORD_SEPARATOR As String = "~"
    Public Const FIELD_SEPARATOR As String = "|"
    Public Const STATUS_FAILURE As String = "1"
    ' The record that holds the column names (Constants.General.ROW_COLUMN_NAME).
    Private Const mintColumnNameRecord As Integer = 2

    Private mstrActualData As String
    Private mstrRecords()() As String

    Public Sub New(ByVal pstrData As String)
        mstrActualData = pstrData
        Dim lstrRecords() As String = pstrData.Split(New String() {RECORD_SEPARATOR}, StringSplitOptions.None)
        ReDim mstrRecords(lstrRecords.Length - 1)
        For lintRecord As Integer = 0 To lstrRecords.Length - 1
            mstrRecords(lintRecord) = lstrRecords(lintRecord).Split(New String() {FIELD_SEPARATOR}, StringSplitOptions.None)
        Next
    End Sub

    Public Function numberOfRecords() As Integer
        Return mstrRecords.Length
    End Function

    Public Function getRecord(ByVal pintRecord As Integer) As String()
        Return mstrRecords(pintRecord)
    End Function

    Public Function getField(ByVal pintRecord As Integer, ByVal pintField As Integer) As String
        Return mstrRecords(pintRecord)(pintField)
    End Function

    ''' <summary>The field of a record under the column of that name in the column-name record.</summary>
    Public Function getFieldByName(ByVal pintRecord As Integer, ByVal pstrName As String) As String
        Return getField(pintRecord, Array.IndexOf(mstrRecords(mintColumnNameRecord), pstrName))
    End Function

    ''' <summary>The reply as it came, before splitting.</summary>
    Public Function GetActualData() As String
        Return mstrActualData
    End Function
End Class
