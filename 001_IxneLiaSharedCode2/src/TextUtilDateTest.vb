Imports NUnit.Framework

<TestFixture()> Public Class TextUtilDateTest

    ''' <summary>
    ''' US date text both ways, M/d/yyyy with a 24-hour time; a date alone is midnight, and text
    ''' that is no date gives Date.MinValue.
    ''' </summary>
    <Test()> Public Sub UsDateText()
        Dim theDate As New Date(2009, 3, 7, 14, 5, 9)
        Assert.AreEqual("3/7/2009 14:05:09", TextUtil.DateToStringUS(theDate))
        Assert.AreEqual(theDate, TextUtil.StringToDate("3/7/2009 14:05:09"))
        Assert.AreEqual(New Date(2009, 3, 7), TextUtil.StringToDate("3/7/2009"))
        Assert.AreEqual(Date.MinValue, TextUtil.StringToDate("no date"))
    End Sub

End Class
