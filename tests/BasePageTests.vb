''' <summary>
''' clsBasePage の規則（コードの0埋め、和暦・yyyyMMdd の解析、DE クラス、入力パネル表示中の使用可否）。
''' ページと同じく派生ページから呼ぶ。
''' </summary>
Public Class BasePageTests

    ''' <summary>
    ''' Adds nothing of its own and exists only to give the tests a concrete page on which to call
    ''' the clsBasePage members.
    ''' </summary>
    Private Class TestPage
        Inherits clsBasePage
    End Class

    <Fact>
    Public Sub CodeIsPaddedToItsPlaces()
        Dim objPage As New TestPage
        ' Short codes get leading zeros up to the place count, so "7" with 3 places becomes "007";
        ' a code already longer than the places, like "1234", is returned unchanged.
        Assert.Equal("007", objPage.GetCodeValueSetting("7", 3))
        Assert.Equal("1234", objPage.GetCodeValueSetting("1234", 3))
        ' A place count of zero or below, down to Int32.MinValue, leaves the code as given instead
        ' of failing.
        Assert.Equal("7", objPage.GetCodeValueSetting("7", 0))
        Assert.Equal("7", objPage.GetCodeValueSetting("7", Int32.MinValue))
    End Sub

    <Fact>
    Public Sub NumbersAndDatesAreParsedFromNarrowedText()
        Dim objPage As New TestPage
        ' Full-width digits with surrounding spaces test that the text is narrowed and trimmed
        ' before parsing.
        Dim strText As String = " １２ "
        Dim intValue As Int32 = Int32.MinValue
        ' strText is rewritten in place to the narrowed, trimmed "12", so the caller's variable is
        ' changed as well as intValue.
        Assert.True(objPage.TryIntegerParse(strText, objPage.GetFormatGG(), intValue))
        Assert.Equal(12, intValue)
        Assert.Equal("12", strText)
        ' 数字でなければ値はそのまま
        strText = "ab"
        ' This overload takes no format; on text that is not a number it returns False and leaves
        ' the previous value of 12 untouched.
        Assert.False(objPage.TryIntegerParse(strText, intValue))
        Assert.Equal(12, intValue)

        Dim dtmValue As DateTime
        ' Plain yyyyMMdd text is accepted here and gives the Gregorian date.
        Assert.True(objPage.TryDateParse("19900304", objPage.GetFormatGG(), dtmValue))
        Assert.Equal(New DateTime(1990, 3, 4), dtmValue)
        ' 31 February does not exist, so the parse fails rather than rolling over into March.
        Assert.False(objPage.TryDateParse("19900231", objPage.GetFormatGG(), dtmValue))

        ' Heisei 2 maps to 1990, so the era form and "19900304" above give the same date.
        Assert.True(objPage.TryDateParseJP("平成2年3月4日", dtmValue))
        Assert.Equal(New DateTime(1990, 3, 4), dtmValue)
        ' The first-year word and full-width digits are both accepted, and Reiwa 1 gives 2019.
        Assert.True(objPage.TryDateParseJP("令和元年５月１日", objPage.GetFormatJP(), dtmValue))
        Assert.Equal(New DateTime(2019, 5, 1), dtmValue)
        ' A date with no day part is rejected.
        Assert.False(objPage.TryDateParseJP("平成2年3月", dtmValue))
        ' The format from GetFormatJP carries the Japanese calendar, so "gg" prints the era name
        ' and "y" the year within that era.
        Assert.Equal("令和6年9月2日", New DateTime(2024, 9, 2).ToString("ggy年M月d日", objPage.GetFormatJP()))
    End Sub

    <Fact>
    Public Sub DisabledButtonGetsDEClass()
        Dim objPage As New TestPage
        Dim btnTarget As New System.Web.UI.WebControls.Button With {.CssClass = "cssSubmit", .Enabled = False}
        ' Calling twice checks that the DE suffix is added only once and not stacked.
        objPage.SetButtonCssClass(btnTarget)
        objPage.SetButtonCssClass(btnTarget)
        Assert.Equal("cssSubmitDE", btnTarget.CssClass)
        btnTarget.Enabled = True
        ' Once the button is enabled again, the DE suffix is removed and the base class is
        ' restored.
        objPage.SetButtonCssClass(btnTarget)
        Assert.Equal("cssSubmit", btnTarget.CssClass)
    End Sub

    <Fact>
    Public Sub ChangeControlsEnabledLeavesInputPanelsAlone()
        Dim objPage As New TestPage
        Dim viwMain As New System.Web.UI.WebControls.View
        Dim btnSearch As New System.Web.UI.WebControls.Button With {.CssClass = "cssButton"}
        Dim btnLocked As New System.Web.UI.WebControls.Button With {.CssClass = "cssButtonDE", .Enabled = False}
        Dim pnlBox As New System.Web.UI.WebControls.Panel
        Dim txtCode As New System.Web.UI.WebControls.TextBox
        Dim pnlInput As New System.Web.UI.WebControls.Panel With {.CssClass = "cssInputBase"}
        Dim btnEndInput As New System.Web.UI.WebControls.Button With {.CssClass = "cssSubmit"}
        pnlBox.Controls.Add(txtCode)
        pnlInput.Controls.Add(btnEndInput)
        Dim tblBase As New System.Web.UI.WebControls.Table
        tblBase.Rows.Add(New System.Web.UI.WebControls.TableRow)
        tblBase.Rows(0).Cells.Add(New System.Web.UI.WebControls.TableCell)
        tblBase.Rows(0).Cells(0).Controls.Add(pnlInput)
        viwMain.Controls.Add(btnSearch)
        viwMain.Controls.Add(btnLocked)
        viwMain.Controls.Add(pnlBox)
        viwMain.Controls.Add(tblBase)

        ' Disabling walks down through nested children, including the panel held inside a table
        ' cell.
        objPage.ChangeControlsEnabled(viwMain, False)
        Assert.False(btnSearch.Enabled)
        Assert.False(txtCode.Enabled)
        ' 入力パネルとそれを囲む入れ物は使用可のまま（入力終了ボタンが効く）
        Assert.True(btnEndInput.Enabled And pnlInput.Enabled And tblBase.Rows(0).Cells(0).Enabled And tblBase.Enabled)
        ' ChangeControlsEnabled changes only Enabled and leaves CssClass alone; the DE class comes
        ' from SetButtonCssClass.
        Assert.Equal("cssButton", btnSearch.CssClass)

        ' On re-enabling, a button whose class already ends in DE counts as switched off by
        ' settings and stays disabled.
        objPage.ChangeControlsEnabled(viwMain, True)
        Assert.True(btnSearch.Enabled And txtCode.Enabled And pnlBox.Enabled)
        ' 設定で止めたボタン（DE）は止めたまま
        Assert.False(btnLocked.Enabled)
        Assert.Equal("cssButtonDE", btnLocked.CssClass)
    End Sub

End Class
