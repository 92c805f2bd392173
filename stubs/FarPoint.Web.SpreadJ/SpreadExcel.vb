' Stand-in for the commercial grid control FarPoint Spread for ASP.NET (FarPoint.Web.SpreadJ).
' Written from its callers in this project only: FpSpread.SaveExcel, through NPOI's HSSF (.xls).

Namespace FarPoint.Web.Spread

    Friend Module SpreadExcel

        ''' <summary>
        ''' Writes the sheet as one worksheet: the column header rows first when asked, then every data
        ''' row (hidden rows kept hidden), with widths, heights, spans, bold, size, alignment and borders.
        ''' </summary>
        Friend Function Save(ByVal objSheet As SheetView, ByVal strFileName As String, ByVal blnHeaders As Boolean) As Boolean
            Try
                Dim objBook As New NPOI.HSSF.UserModel.HSSFWorkbook()
                Dim strName As String = If(String.IsNullOrEmpty(objSheet.SheetName), "Sheet1", objSheet.SheetName)
                Dim objTarget As NPOI.SS.UserModel.ISheet = objBook.CreateSheet(NPOI.SS.Util.WorkbookUtil.CreateSafeSheetName(strName))
                Dim dicStyles As New Dictionary(Of String, NPOI.SS.UserModel.ICellStyle)
                Dim intOffset As Integer = 0

                For intColumn As Integer = 0 To objSheet.ColumnCount - 1
                    objTarget.SetColumnWidth(intColumn, Math.Min(255 * 256, objSheet.Columns(intColumn).Width * 256 \ 7))
                Next

                If blnHeaders Then
                    For intRow As Integer = 0 To objSheet.ColumnHeader.RowCount - 1
                        Dim objRow As Row = objSheet.ColumnHeader.Rows(intRow)
                        Dim objTargetRow As NPOI.SS.UserModel.IRow = objTarget.CreateRow(intRow)
                        objTargetRow.HeightInPoints = CSng(objRow.Height * 0.75)
                        For intColumn As Integer = 0 To objSheet.ColumnCount - 1
                            Dim objCell As Cell = objSheet.ColumnHeader.Cells.Find(intRow, intColumn)
                            WriteCell(objBook, objTargetRow, intColumn, objCell, New StyledItem() {objCell, objRow}, HorizontalAlign.Center, dicStyles)
                        Next
                    Next
                    AddMerges(objTarget, objSheet.ColumnHeaderSpans, 0, objSheet.ColumnHeader.RowCount, objSheet.ColumnCount)
                    intOffset = objSheet.ColumnHeader.RowCount
                End If

                For intRow As Integer = 0 To objSheet.RowCount - 1
                    Dim objRow As Row = objSheet.Rows(intRow)
                    Dim objAlternate As AlternatingRow = objSheet.AlternatingRows(intRow Mod objSheet.AlternatingRows.Count)
                    Dim objTargetRow As NPOI.SS.UserModel.IRow = objTarget.CreateRow(intOffset + intRow)
                    objTargetRow.HeightInPoints = CSng(objRow.Height * 0.75)
                    If Not objRow.Visible Then objTargetRow.ZeroHeight = True
                    For intColumn As Integer = 0 To objSheet.ColumnCount - 1
                        Dim objCell As Cell = objSheet.Cells.Find(intRow, intColumn)
                        WriteCell(objBook, objTargetRow, intColumn, objCell, New StyledItem() {objCell, objRow, objSheet.Columns(intColumn), objAlternate}, HorizontalAlign.NotSet, dicStyles)
                    Next
                Next
                AddMerges(objTarget, objSheet.DataSpans, intOffset, objSheet.RowCount, objSheet.ColumnCount)

                Using stmFile As New IO.FileStream(strFileName, IO.FileMode.Create, IO.FileAccess.Write)
                    objBook.Write(stmFile)
                End Using
                objBook.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub WriteCell(ByVal objBook As NPOI.HSSF.UserModel.HSSFWorkbook, ByVal objTargetRow As NPOI.SS.UserModel.IRow, ByVal intColumn As Integer,
                              ByVal objCell As Cell, ByVal objItems As StyledItem(), ByVal halDefault As HorizontalAlign,
                              ByVal dicStyles As Dictionary(Of String, NPOI.SS.UserModel.ICellStyle))
            Dim objTargetCell As NPOI.SS.UserModel.ICell = objTargetRow.CreateCell(intColumn)
            If objCell IsNot Nothing AndAlso objCell.Text.Length > 0 Then objTargetCell.SetCellValue(objCell.Text)
            objTargetCell.CellStyle = GetCellStyle(objBook, ItemStyle.Resolve(objItems, halDefault), dicStyles)
        End Sub

        ''' <summary>One workbook style per distinct bold/size/font/alignment/border combination.</summary>
        Private Function GetCellStyle(ByVal objBook As NPOI.HSSF.UserModel.HSSFWorkbook, ByVal objStyle As ItemStyle,
                                      ByVal dicStyles As Dictionary(Of String, NPOI.SS.UserModel.ICellStyle)) As NPOI.SS.UserModel.ICellStyle
            Dim dblPoints As Double = If(objStyle.Size.Unit.Type = UnitType.Point, objStyle.Size.Unit.Value, 0)
            Dim strFont As String = If(objStyle.Names Is Nothing, String.Empty, objStyle.Names(0))
            Dim blnBorders(3) As Boolean
            For intSide As Integer = 0 To 3
                blnBorders(intSide) = objStyle.BorderStyles(intSide) <> BorderStyle.NotSet AndAlso objStyle.BorderStyles(intSide) <> BorderStyle.None
            Next
            Dim strKey As String = String.Join("|", objStyle.Bold.GetValueOrDefault, dblPoints, strFont, objStyle.HorizontalAlign, objStyle.VerticalAlign,
                                               blnBorders(0), blnBorders(1), blnBorders(2), blnBorders(3))
            Dim objCellStyle As NPOI.SS.UserModel.ICellStyle = Nothing
            If dicStyles.TryGetValue(strKey, objCellStyle) Then Return objCellStyle

            objCellStyle = objBook.CreateCellStyle()
            Dim objFont As NPOI.SS.UserModel.IFont = objBook.CreateFont()
            objFont.IsBold = objStyle.Bold.GetValueOrDefault
            If dblPoints > 0 Then objFont.FontHeightInPoints = dblPoints
            If strFont.Length > 0 Then objFont.FontName = strFont
            objCellStyle.SetFont(objFont)
            Select Case objStyle.HorizontalAlign
                Case HorizontalAlign.Left : objCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
                Case HorizontalAlign.Center : objCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
                Case HorizontalAlign.Right : objCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
            End Select
            Select Case objStyle.VerticalAlign
                Case VerticalAlign.Top : objCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Top
                Case VerticalAlign.Bottom : objCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Bottom
                Case Else : objCellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
            End Select
            If blnBorders(0) Then objCellStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
            If blnBorders(1) Then objCellStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
            If blnBorders(2) Then objCellStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
            If blnBorders(3) Then objCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
            dicStyles.Add(strKey, objCellStyle)
            Return objCellStyle
        End Function

        Private Sub AddMerges(ByVal objTarget As NPOI.SS.UserModel.ISheet, ByVal objSpans As DefaultSheetSpanModel, ByVal intOffset As Integer,
                              ByVal intRows As Integer, ByVal intColumns As Integer)
            For Each objRange As CellRange In objSpans.Ranges
                If objRange.Row < 0 OrElse objRange.Column < 0 OrElse objRange.Row >= intRows OrElse objRange.Column >= intColumns Then Continue For
                Dim intLastRow As Integer = Math.Min(objRange.Row + objRange.RowCount, intRows) - 1
                Dim intLastColumn As Integer = Math.Min(objRange.Column + objRange.ColumnCount, intColumns) - 1
                If intLastRow = objRange.Row AndAlso intLastColumn = objRange.Column Then Continue For
                objTarget.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(intOffset + objRange.Row, intOffset + intLastRow, objRange.Column, intLastColumn))
            Next
        End Sub

    End Module

End Namespace
