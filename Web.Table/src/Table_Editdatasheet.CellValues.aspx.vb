Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.SessionState
Imports System.Configuration
Imports System.IO.StringReader
Imports MetaFunctionsNet
Imports MM_PseudoTables


Partial Public Class Table_Editdatasheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Reorders the three /-separated parts of DateValue's text into month/day/year: formats
    ''' listing the month first keep the order, formats listing the day first swap the first two
    ''' parts, so "25/12/2024" under DD/MM/YYYY becomes "12/25/2024". The DD MMM and MM DDD formats
    ''' are split on "/" as well. A format not listed returns Nothing, and text with fewer than
    ''' three parts fails on the index.
    ''' </summary>
    Public Function RequiredFormat(ByVal DateFormat As String, ByVal DateValue As Object) As Object
        Dim RequiredFormat_Value As Object
        Dim strArray As Array
        Dim mydate As String
        Select Case DateFormat
            Case "MM/DD/YY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(0) & "/" & strArray(1) & "/" & strArray(2)
            Case "MM/DD/YYYY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(0) & "/" & strArray(1) & "/" & strArray(2)
            Case "DD/MM/YY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(1) & "/" & strArray(0) & "/" & strArray(2)
            Case "DD/MM/YYYY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(1) & "/" & strArray(0) & "/" & strArray(2)
            Case "DD MMM YY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(1) & "/" & strArray(0) & "/" & strArray(2)
            Case "DD MMM YYYY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(1) & "/" & strArray(0) & "/" & strArray(2)
            Case "MM DDD YY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(0) & "/" & strArray(1) & "/" & strArray(2)
            Case "MM DDD YYYY"
                mydate = DateValue.ToString
                strArray = mydate.Split("/")
                RequiredFormat_Value = strArray(0) & "/" & strArray(1) & "/" & strArray(2)
        End Select
        Return RequiredFormat_Value
    End Function
    ''' <summary>
    ''' Called from the browser through AjaxPro: looks up the column's Valid_Format in MMCOLUMNDEF
    ''' and hands it, with the cell's table, id, time period and value, to Start_RowCalculation; the
    ''' "0" returned carries no result.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
   Public Function RowCalulation(ByVal tabno As Integer, ByVal tid As String, ByVal TP As String, ByVal ColName As String, ByVal ColValue As String) As String
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        Dim oRowCalc As New RowCalculation(Provider, Connection)

        Dim Reader As IDataReader
        Dim oPseduoTable As Object = New PseudoTables(Provider, Connection)
        Reader = oPseduoTable.SEL_DATA_FROM_MMCOLUMNDEF(tabno, ColName)
        ' Read's result is not tested: a column with no MMCOLUMNDEF row leaves no current row, and
        ' Item then throws.
        Reader.Read()
        Dim Valid_Format As String
        Valid_Format = Reader.Item("Valid_Format").ToString
        Reader.Dispose()

        oRowCalc.Start_RowCalculation(tabno, tid, TP, ColName, ColValue, Valid_Format)

        Return "0"
    End Function
    ''' <summary>
    ''' Another AjaxPro call: records a cell's value in SubGridTD, keyed by table number, row id and
    ''' time period. Blank id and period become "-1" and "-2" before matching, so repeated calls for
    ''' a blank key find the same row.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function StoreSubGrid(ByVal tabno As Integer, ByVal tid As String, ByVal TP As String, ByVal ColName As String, ByVal ColValue As String, ByVal nodeno As String) As String
        If tid = "" Then
            tid = "-1"
        End If
        If TP = "" Then
            TP = "-2"
        End If

        Dim i As Integer
        Dim flag As Integer = 0

        ' With rows present, every row whose three keys match as text takes the new value, and
        ' ColumnName and NodeNo of a matched row stay as they were. Only when none matched is a
        ' row added, the same as for an empty table.
        If SubGridTD.Rows.Count > 0 Then
            For i = 0 To SubGridTD.Rows.Count - 1
                If (SubGridTD.Rows(i).Item("TableNo").ToString = tabno) And SubGridTD.Rows(i).Item("ColId").ToString = tid And SubGridTD.Rows(i).Item("ColTimePeriod").ToString = TP Then
                    SubGridTD.Rows(i).Item("ColumnValue") = ColValue
                    ' AcceptChanges marks the rows unchanged, so SubGridTD keeps no pending row
                    ' states between calls.
                    SubGridTD.AcceptChanges()
                    flag = 1
                End If
            Next

            If flag = 0 Then
                Dim dr As DataRow
                dr = SubGridTD.NewRow
                dr("TableNo") = tabno
                dr("ColumnName") = ColName
                dr("ColId") = tid
                dr("ColTimePeriod") = TP
                dr("ColumnValue") = ColValue
                dr("NodeNo") = nodeno
                SubGridTD.Rows.Add(dr)
                SubGridTD.AcceptChanges()
            End If
        Else
            Dim dr As DataRow
            dr = SubGridTD.NewRow
            dr("TableNo") = tabno
            dr("ColumnName") = ColName
            dr("ColId") = tid
            dr("ColTimePeriod") = TP
            dr("ColumnValue") = ColValue
            dr("NodeNo") = nodeno
            SubGridTD.Rows.Add(dr)
            SubGridTD.AcceptChanges()
        End If


        Return ""
    End Function

    ''' <summary>
    ''' Scans the format right to left; each quoted run's text goes before what was gathered, so all
    ''' quoted text is joined in order and then removed from the value. With "$"### the value "$123"
    ''' gives "123"; with "A"##"B" only the joined "AB" is removed, not A and B apart.
    ''' </summary>
    Public Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim i As Integer
        Dim StrVal As String
        StrVal = ""

        For i = ColFormat.Length To 1 Step -1
            Select Case (ColFormat.Chars(i - 1).ToString)
                Case """"
                    i = i - 1
                    While (i > 0)
                        If (ColFormat.Chars(i - 1).ToString = """") Then
                            Exit While
                        End If
                        StrVal = ColFormat.Chars(i - 1).ToString + StrVal
                        i = i - 1
                    End While
            End Select
        Next
        If StrVal <> "" Then
            Colvalue = Colvalue.Replace(StrVal, "")
        End If
        Return (Colvalue)
    End Function
    ''' <summary>
    ''' Shapes a cell's typed text to the column's Valid_Format, after NewColValue strips the
    ''' format's quoted text from it; an empty format gives an empty result.
    ''' </summary>
    Public Function FormatedColValue(ByVal CtrlText As String, ByVal Valid_Format As String) As String
        Dim j, i As Integer
        Dim TempArray(Valid_Format.Length) As String 'Temparray stores datas of an textbox.Only a character is stored by an index  
        Dim arr As Array
        Dim ValueChars As Array
        Dim strChar As String

        Dim FormattedValue As String
        Dim charLen As Integer

        CtrlText = NewColValue(CtrlText, Valid_Format)
        ValueChars = CtrlText.ToCharArray

        charLen = ValueChars.Length
        i = Valid_Format.Length
        FormattedValue = ""

        If Valid_Format.Length > 0 Then

            ' A format starting with # takes the decimal path: "12" gives "12.00", "12.5" gives
            ' "12.50", ".5" gives "0.50" and "12.345" stays as typed; a part after a second point
            ' is dropped. TempArray stays empty here, so the final loop adds nothing.
            If (Valid_Format.IndexOf("#")) = 0 Then
                If CtrlText.Contains(".") Then
                    arr = CtrlText.Split(".")
                    If (arr(0).ToString()) = "" Then
                        FormattedValue = "0"
                    Else
                        FormattedValue = arr(0).ToString()
                    End If
                    If arr(1).ToString().Length = 1 Then

                        FormattedValue = FormattedValue + "." + arr(1).ToString() + "0"
                    Else
                        FormattedValue = FormattedValue + "." + arr(1).ToString()
                    End If
                Else
                    FormattedValue = (CtrlText + ".00")
                End If

            Else
                While (i > 0)      'stores characters in Temp array, past the quoted text's slots
                    If (Valid_Format.Chars(i - 1).ToString = """") Then
                        i = i - 1
                        While (i > 0 AndAlso Valid_Format.Chars(i - 1).ToString <> """")
                            i = i - 1
                        End While
                    ElseIf (charLen > 0) Then
                        ' Value characters fill format slots from the right, one each: with "$"###
                        ' the value "12" lands in the last two # slots, and "1234" keeps only
                        ' "234", as its leftmost character finds no slot.
                        TempArray(i - 1) = ValueChars((charLen - 1))
                        charLen = charLen - 1
                    End If
                    i = i - 1
                End While
                i = Valid_Format.Length

                ' Second pass: slots inside quotes are set to empty text, while the quote marks'
                ' own slots stay Nothing.
                While (i > 0)
                    strChar = Valid_Format.Chars(i - 1).ToString
                    Select Case (strChar)
                        Case """"
                            i = i - 1
                            While (i > 0)
                                If (Valid_Format.Chars(i - 1).ToString = """") Then
                                    Exit While
                                End If
                                TempArray(i - 1) = ""
                                i = i - 1
                            End While
                    End Select
                    i = i - 1
                End While

                i = Valid_Format.Length
                ' Third pass: a # slot still Nothing or empty gets 0, A and N slots keep what they
                ' hold, and quoted text is copied into its slots, so "$"### with "12" ends as
                ' "$012".
                While (i > 0)
                    strChar = Valid_Format.Chars(i - 1).ToString
                    Select Case (strChar)
                        Case "A"
                        Case "N"
                        Case "#"
                            If (TempArray(i - 1) = "") Then
                                TempArray(i - 1) = 0

                            End If
                        Case """"
                            i = i - 1
                            While (i > 0)
                                strChar = Valid_Format.Chars(i - 1).ToString
                                If (strChar = """") Then
                                    Exit While
                                End If
                                TempArray(i - 1) = Valid_Format.Chars(i - 1).ToString
                                i = i - 1
                            End While

                    End Select
                    i = i - 1
                End While
            End If

            ' Nothing slots are skipped (the quote marks', unfilled A or N slots and the array's
            ' extra last slot), so the result can be shorter than the format.
            For j = 0 To TempArray.Length - 1
                If Not IsNothing(TempArray(j)) Then
                    FormattedValue = FormattedValue + TempArray(j)
                End If
            Next
        End If
        Return (FormattedValue)
    End Function

    ''' <summary>
    ''' Any unhandled error on the page sends the user to the shared error page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")

    End Sub
End Class
