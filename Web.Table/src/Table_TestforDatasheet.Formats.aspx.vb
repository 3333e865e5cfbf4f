' Helpers that format datasheet values. One reorders a slash-separated date into month/day/year
' text, and the other strips decoration from a number string according to its display format.
' Neither reads or changes page state.
Partial Public Class Table_TestforDatasheet
    Inherits System.Web.UI.Page
#Region " RequiredFormat(Date value) "
    ''' <summary>
    ''' DateValue is split on "/" even for the DD MMM formats, so it needs at least three
    ''' slash-separated parts. A DD-first format swaps the first two parts, and a YY format prefixes
    ''' "20": "25/12/24" with "DD/MM/YY" gives "12/25/2024". A format not listed returns Nothing.
    ''' </summary>
    Public Function RequiredFormat(ByVal DateFormat As String, ByVal DateValue As Object) As Object

        Dim DateSplit As Array
        Dim FormattedDate
        Select Case DateFormat
            Case "MM/DD/YY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(0) & "/" & DateSplit(1) & "/" & "20" & DateSplit(2)
            Case "MM/DD/YYYY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(0) & "/" & DateSplit(1) & "/" & DateSplit(2)
            Case "DD/MM/YY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(1) & "/" & DateSplit(0) & "/" & "20" & DateSplit(2)
            Case "DD/MM/YYYY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(1) & "/" & DateSplit(0) & "/" & DateSplit(2)
            Case "DD MMM YY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(1) & "/" & DateSplit(0) & "/" & "20" & DateSplit(2)
            Case "DD MMM YYYY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(1) & "/" & DateSplit(0) & "/" & DateSplit(2)
            Case "MM DDD YY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(0) & "/" & DateSplit(1) & "/" & "20" & DateSplit(2)
            Case "MM DDD YY"
                DateSplit = DateValue.ToString.Split("/")
                FormattedDate = DateSplit(0) & "/" & DateSplit(1) & "/" & "20" & DateSplit(2)
        End Select
        Return FormattedDate
    End Function
#End Region
#Region " NewColValue - Converting Character into Decimal format "
    Public Function NewColValue(ByVal Colvalue As String, ByVal ColFormat As String) As String
        Dim RemovableString As String = ""
        Dim j As Integer = ColFormat.Length
        ' Only a format that starts with "#" takes this branch. Here a value whose text after the
        ' first dot is exactly "00" loses its fraction: "12.00" becomes "12", while "12.50" stays
        ' as it is.
        If ColFormat.IndexOf("#") = 0 Then
            If Colvalue.Contains(".") Then
                Dim ValueParts As Array = Colvalue.Split(".")
                If ValueParts(1).ToString = "00" Then
                    Colvalue = ValueParts(0).ToString
                End If
            End If
        Else
            ' The format is scanned from its end, and each character between a pair of double
            ' quotes is prepended, so the literal keeps its order. Format 0.00" kg" yields " kg"
            ' and turns "5.00 kg" into "5.00". Several quoted parts join into one string, which is
            ' removed only where the parts appear together.
            While j > 0
                Dim ch As Char = ColFormat(j - 1)
                If ch.ToString = """" Then
                    j = j - 1
                    While j > 0
                        ch = ColFormat(j - 1)
                        If ch.ToString = """" Then
                            Exit While
                        Else
                            RemovableString = ch.ToString + RemovableString
                        End If
                        j = j - 1
                    End While
                End If
                j = j - 1
            End While
            If RemovableString <> "" Then
                Colvalue = Colvalue.Replace(RemovableString, "")
            End If
        End If
        Return Colvalue
    End Function

#End Region
End Class
