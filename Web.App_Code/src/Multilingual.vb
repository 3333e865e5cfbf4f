' Supplies date and time format patterns. Three of them follow the current culture and so can
' differ between requests, while InsertDatePattern is one fixed layout.
Imports System.Data.SqlClient
Imports System.Globalization

Public Module Multilingual

    Public ReadOnly Property GetShortTimePattern()
        Get
            Return CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        End Get
    End Property

    Public ReadOnly Property GetShortDatePattern()
        Get
            Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        End Get
    End Property

    Public ReadOnly Property GetFullDateTimePattern()
        Get
            Return CultureInfo.CurrentCulture.DateTimeFormat.FullDateTimePattern
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other patterns, this does not vary with culture, so text built with it keeps
    ''' month, day, year order everywhere.
    ''' </summary>
    Public ReadOnly Property InsertDatePattern()
        Get
            Return "MM/dd/yyyy"
        End Get
    End Property

End Module
