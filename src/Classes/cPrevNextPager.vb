' Pager of a list: first, previous, next and last page buttons over the records
Public Class cPrevNextPager
    Public FirstButton, PrevButton, NextButton, LastButton As cPagerButton
    Public FromIndex, ToIndex, RecordCount, PageSize, CurrentPage, PageCount As Integer

    ''' <summary>
    ''' Take startRec 21, displayRecs 10 and totalRecs 45: ToIndex is 30, CurrentPage is 3 and
    ''' PageCount is 5, with the last page starting at 41. Prev goes to 11 and Next to 31, and all
    ''' four buttons are enabled. PageSize is at least 1, so the divisions never divide by zero.
    ''' </summary>
    Public Sub New(ByVal startRec As Integer, ByVal displayRecs As Integer, ByVal totalRecs As Integer)
        PageSize = Math.Max(displayRecs, 1)
        RecordCount = totalRecs
        FromIndex = startRec
        ToIndex = Math.Min(startRec + PageSize - 1, totalRecs)
        CurrentPage = (startRec - 1) \ PageSize + 1
        PageCount = (totalRecs + PageSize - 1) \ PageSize
        Dim lastStart As Integer = (PageCount - 1) * PageSize + 1
        FirstButton = New cPagerButton(1, startRec > 1)
        PrevButton = New cPagerButton(Math.Max(startRec - PageSize, 1), startRec > 1)
        NextButton = New cPagerButton(startRec + PageSize, startRec + PageSize <= totalRecs)
        LastButton = New cPagerButton(lastStart, startRec < lastStart)
    End Sub
End Class

Public Class cPagerButton
    Public Start As Integer
    Public Enabled As Boolean

    Public Sub New(ByVal start As Integer, ByVal enabled As Boolean)
        Me.Start = start
        Me.Enabled = enabled
    End Sub
End Class
