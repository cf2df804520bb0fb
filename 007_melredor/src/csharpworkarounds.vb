Imports System.Runtime.CompilerServices

Namespace Global.csharpworkarounds
    ''' <summary>
    ''' Extension forms of date and dictionary helpers, called as d.GetQuarter, d.DateLastDayOfMonth and
    ''' dict.ValueOrDefault(key, default) by the GL statements and by the archiver.
    ''' </summary>
    Public Module DateAndDictionaryExtensions

        ''' <summary>Calendar quarter of the date, 1 (Jan-Mar) to 4 (Oct-Dec).</summary>
        <Extension()>
        Public Function GetQuarter(d As Date) As Integer
            Return (d.Month - 1) \ 3 + 1
        End Function

        ''' <summary>Last day of the date's month, time of day dropped.</summary>
        <Extension()>
        Public Function DateLastDayOfMonth(d As Date) As Date
            Return AppCore.Utils.DateLastDayOfMonth(d)
        End Function

        ''' <summary>The value stored under key, or defval when the key is absent.</summary>
        <Extension()>
        Public Function ValueOrDefault(Of Tk, Tv)(d As Dictionary(Of Tk, Tv), key As Tk, defval As Tv) As Tv
            Return AppCore.Utils.DictionaryValueOrDefault(d, key, defval)
        End Function

    End Module
End Namespace
