' Prints PowerPoint slides by turning each one into a bitmap and feeding those bitmaps to a
' PrintDocument. print(app) collects the printer settings from a PrintDialog. UPIC_Print then
' calls Input and convBMP.UPIC_conv once per slide, writing temp\inputUPICn.bmp and
' temp\outputUPICn.bmp. It calls getReductRate to set margins and finally calls printDoc.Print,
' which raises PrintHandler once per sheet. The fields CurrentPrintPage, PrintedCopies,
' PrintCopies, PrintReverse and filepath_working are set before Print and advanced by
' PrintHandler, so they must be ready before printing starts.
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' UPIC印刷クラス
''' </summary>
''' <remarks></remarks>
Public Class UPIC_print

   '定数定義===================================
   Const FILENAME_INPUT As String = "\inputUPIC"
   Const FILENAME_OUTPUT As String = "\outputUPIC"
   Const FILENAME_EXTENSION As String = ".bmp"
   ''' <summary>
   ''' Used in three ways: as the copy count given to the printer, as the scale factor for slide
   ''' export, and as the starting value of PrintedCopies.
   ''' </summary>
   Const PRINT_SIZERATE As Integer = 1
   '============================================
   '変数定義===================================
   Dim PrintPage As Integer = 0
   ''' <summary>
   ''' Number of the next page PrintHandler draws. For a selection it is a temp file number counting
   ''' from 1; for other ranges it is a slide number between FromPage and ToPage.
   ''' </summary>
   Dim CurrentPrintPage As Integer = 1
   ''' <summary>
   ''' Count of copies already drawn, starting at 1. It counts copies of the current page when
   ''' uncollated and copies of the whole set when collated.
   ''' </summary>
   Dim PrintedCopies As Integer = 0
   ''' <summary>
   ''' True only when the user typed a SomePages range whose FromPage is greater than its ToPage.
   ''' </summary>
   Dim PrintReverse As Boolean = False
   ''' <summary>
   ''' Temp folder that holds the intermediate bitmaps, filled in by print(app) from the temp
   ''' environment variable.
   ''' </summary>
   Dim filepath_working As String = ""
   ''' <summary>
   ''' Copies the user asked for. The printer itself is asked for PRINT_SIZERATE copies, so
   ''' PrintHandler repeats pages until PrintedCopies reaches this value.
   ''' </summary>
   Dim PrintCopies As Integer = 0
   '============================================
   'インスタンス定義
   Dim printDoc As New PrintDocument
   ''' <summary>
   ''' A new PowerPoint application is created with each instance. print(app) replaces it with the
   ''' caller's application.
   ''' </summary>
   Dim application As PowerPoint.Application = New PowerPoint.Application
   ''' <summary>
   ''' Read once when the instance is built, from the application created above. UPIC_Print and
   ''' PrintHandler use it for the Selection range.
   ''' </summary>
   Dim selectedSlides As PowerPoint.Selection = application.ActiveWindow.Selection
   Dim convBMP As New UPIC_convert
   ''' <summary>
   ''' 印刷実行
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub print()
      '印刷実行
      Me.print(application)
   End Sub

   '----------------------------------------------------------------------
   ' 関数名：　print
   ' 機能:  印刷実行
   '引数:   アプリケーション
   ' 戻り値:   i = 0:印刷成功
   '　　　　　　i < 0:エラー
   ' 備考:
   '----------------------------------------------------------------------
   Public Function print(ByVal app As PowerPoint.Application) As Integer
      'エラーコード
      Dim ret_macro As Integer = 0

      'テンプレートパスの取得
      filepath_working = System.Environment.GetEnvironmentVariable("temp")
      ' Any exception below, including one from a PowerPoint call, ends the method with -1.
      Try
         application = app
         '作成したPrintDocumentを保持する
         Dim printCtrl As New PrintDialog

         'プリントダイアログに作成したPrintDocumentをセットする
         printCtrl.Document = printDoc

         '初期値設定================================
         'PrintSettingsを設定する
         printCtrl.PrinterSettings = New Printing.PrinterSettings

         'WindowsのPrintDialogを設定する
         printCtrl.UseEXDialog = True

         printCtrl.PrinterSettings.PrintRange = PrintRange.AllPages


         ' Page limits follow the slide count, so a 12-slide presentation allows pages 1 to 12.
         printCtrl.PrinterSettings.MaximumPage = application.ActivePresentation.Slides.Count
         printCtrl.PrinterSettings.MinimumPage = 1
         printCtrl.AllowPrintToFile = True
         printCtrl.PrintToFile = False
         '※選択が有効にならなかった場合
         '１：パワーポイントのウィンドウ⇒スライド一覧を指定して選択した状態にする必要がある
         '２：パワーポイントのオプション⇒詳細設定⇒印刷にチェックがある
         printCtrl.AllowCurrentPage = True
         printCtrl.AllowSelection = True
         printCtrl.AllowSomePages = True


         printCtrl.PrinterSettings.FromPage = 1
         printCtrl.PrinterSettings.ToPage = application.ActivePresentation.Slides.Count
         printCtrl.PrinterSettings.Collate = True
         printCtrl.PrinterSettings.Copies = PRINT_SIZERATE


         'スライドの方向を印刷する用紙に反映する。
         If app.ActivePresentation.PageSetup.SlideHeight < app.ActivePresentation.PageSetup.SlideWidth Then
            ' A slide wider than it is tall, for example 960 x 540, selects landscape paper.
            printCtrl.PrinterSettings.DefaultPageSettings.Landscape = True
         Else
            printCtrl.PrinterSettings.DefaultPageSettings.Landscape = False
         End If

         'PrintDialogを表示する
         If printCtrl.ShowDialog = DialogResult.OK Then
            printDoc.DefaultPageSettings = printCtrl.PrinterSettings.DefaultPageSettings
            ' These margins are set at the next step but replaced before printing by the ones
            ' computed in getReductRate.
            Dim myMargin As New Printing.Margins(10, 10, 10, 10)
            printDoc.PrinterSettings.Collate = printCtrl.PrinterSettings.Collate  '部単位で印刷するかどうか
            printDoc.PrinterSettings.PrintRange = printCtrl.PrinterSettings.PrintRange
            printDoc.PrinterSettings.FromPage = printCtrl.PrinterSettings.FromPage
            printDoc.PrinterSettings.ToPage = printCtrl.PrinterSettings.ToPage

            printDoc.PrinterSettings.PrinterName = printCtrl.PrinterSettings.PrinterName
            printDoc.PrinterSettings.PrintToFile = printCtrl.PrinterSettings.PrintToFile
            PrintCopies = printCtrl.PrinterSettings.Copies
            ' The user's copy count is kept in PrintCopies, and the printer gets a single copy, so
            ' each repeated page comes from PrintHandler.
            printDoc.PrinterSettings.Copies = PRINT_SIZERATE
            '両面印刷の指定がある場合は、適用する。
            If (printCtrl.PrinterSettings.CanDuplex) Then
               printDoc.PrinterSettings.Duplex = printCtrl.PrinterSettings.Duplex
            End If
            '注意！！
            '選択した場合に[SlideRange.SlidesIndex]が１になるが
            '本当は連番で取得する必要あり
            If printDoc.PrinterSettings.PrintRange = PrintRange.Selection Or printDoc.PrinterSettings.PrintRange = PrintRange.CurrentPage Then
               ' Returns -17 when the active window has no slide selection, or when reading the
               ' selection throws, for example because there is no window.
               Try
                  If application.ActiveWindow.Selection.SlideRange.Count <= 0 Then
                     ret_macro = -17
                     '印刷範囲選択なし
                     Return ret_macro
                  End If
               Catch ex As Exception
                  ret_macro = -17
                  '印刷範囲選択なし
                  Return ret_macro
               End Try
            End If
            '印刷範囲選択中にファイルへ出力ボタンを押した場合
            If printDoc.PrinterSettings.PrintToFile Then
               ' Printing to a file needs a target name first; cancelling this dialog returns -18
               ' and nothing is exported.
               Dim dialog As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
               dialog.FileName = "output.prn"
               dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
               dialog.Filter = "PRNファイル(*.prn)|*.prn|すべてのファイル(*.*)|*.*"
               dialog.FilterIndex = 1
               dialog.Title = "保存先を選択してください"
               If Not (dialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                  ret_macro = -18
                  'ファイル選択をキャンセル
                  Return ret_macro
               Else
                  printDoc.PrinterSettings.PrintFileName = dialog.FileName
               End If
            End If
            printDoc.DefaultPageSettings.Margins = myMargin

            If printDoc.PrinterSettings.PrintRange = PrintRange.SomePages And printDoc.PrinterSettings.FromPage > printDoc.PrinterSettings.ToPage Then
               ' A page range entered backwards makes the export and PrintHandler step down
               ' through the pages instead of up.
               PrintReverse = True
            Else
               PrintReverse = False
            End If

            ' PrintHandler is raised once per sheet when UPIC_Print calls printDoc.Print.
            AddHandler printDoc.PrintPage, AddressOf Me.PrintHandler

            ' The return value of the whole print job becomes the result of this method.
            ret_macro = UPIC_Print()

         End If
         printCtrl.Dispose()

      Catch ex As Exception
         ret_macro = -1
      End Try
      ' Stays 0 when the dialog is cancelled, and is -1 when an exception is caught above.
      Return ret_macro
   End Function

   '----------------------------------------------------------------------
   ' 関数名:   UPIC_Print
   ' 機能:  データを出力するUPIC_Printメソッドを呼び出す
   ' 引数:   無し
   ' 戻り値:   i = 0:印刷成功
   '　　　　　　i < 0:エラー
   ' 備考:
   '----------------------------------------------------------------------
   Private Function UPIC_Print() As Integer
      ' -1 survives only if no export or conversion ran, and is set again when an error stops
      ' the print. Otherwise the result of the last UPIC_conv call is returned.
      Dim ret_macro As Integer = -1
      Dim output As Image
      Try
         ' AllPages is turned into an explicit range 1..slide count so the export loop and
         ' PrintHandler can treat it like SomePages.
         If printDoc.PrinterSettings.PrintRange = PrintRange.AllPages Then
            printDoc.PrinterSettings.FromPage = 1
            printDoc.PrinterSettings.ToPage = application.ActivePresentation.Slides.Count
         End If
         PrintedCopies = PRINT_SIZERATE

         Dim CurrentPage As Integer = 0
         Dim SlidePage As Integer

         If printDoc.PrinterSettings.PrintRange = PrintRange.Selection Then
            CurrentPage = 1
            Dim slidesCount As Integer = selectedSlides.SlideRange.Count
            ' The array has slidesCount + 1 elements. Element 0 stays 0 and sorts first, so
            ' elements 1..slidesCount end up holding the selected slide numbers in ascending
            ' order. Example: selecting slides 5, 2 and 7 gives {0,5,2,7}, which sorts to
            ' {0,2,5,7}, so inputUPIC1 comes from slide 2, inputUPIC2 from slide 5 and inputUPIC3
            ' from slide 7.
            Dim slidesIndex(slidesCount) As Integer
            For CurrentPage = 1 To slidesCount
               slidesIndex(CurrentPage) = selectedSlides.SlideRange(CurrentPage).SlideIndex
            Next

            'インデックス順に並び替える。
            Array.Sort(slidesIndex)

            For CurrentPage = 1 To slidesCount
               'スライドの画像として必要な部分を切り出し、画像ファイルをそれぞれ保存する。
               ret_macro = Input(filepath_working & FILENAME_INPUT & CurrentPage & FILENAME_EXTENSION, slidesIndex(CurrentPage))
               ' A failed export (-16) stops before anything is printed.
               If ret_macro < 0 Then Return ret_macro
               '----UPICファイル保存-----
               ret_macro = convBMP.UPIC_conv(filepath_working & FILENAME_INPUT & CurrentPage & FILENAME_EXTENSION, filepath_working & FILENAME_OUTPUT & CurrentPage & FILENAME_EXTENSION, printDoc.DefaultPageSettings.Bounds.Width, printDoc.DefaultPageSettings.Bounds.Height)


            Next
         ElseIf printDoc.PrinterSettings.PrintRange = PrintRange.CurrentPage Then
            CurrentPage = 1
            'スライドの画像として必要な部分を切り出し、画像ファイルをそれぞれ保存する。
            ret_macro = Input(filepath_working & FILENAME_INPUT & 1 & FILENAME_EXTENSION, application.ActiveWindow.Selection.SlideRange.SlideIndex)
            If ret_macro < 0 Then Return ret_macro
            '----UPICファイル保存-----
            ret_macro = convBMP.UPIC_conv(filepath_working & FILENAME_INPUT & 1 & FILENAME_EXTENSION, filepath_working & FILENAME_OUTPUT & 1 & FILENAME_EXTENSION, printDoc.DefaultPageSettings.Bounds.Width, printDoc.DefaultPageSettings.Bounds.Height)
         Else
            ' File numbers count up from 1 whatever the direction. With FromPage 5 and ToPage 3,
            ' slides 5, 4 and 3 go to files 1, 2 and 3.
            For SlidePage = printDoc.PrinterSettings.FromPage To printDoc.PrinterSettings.ToPage Step If(PrintReverse, -1, 1)
               CurrentPage = CurrentPage + 1
               'スライドの画像として必要な部分を切り出し、画像ファイルをそれぞれ保存する。
               ret_macro = Input(filepath_working & FILENAME_INPUT & CurrentPage & FILENAME_EXTENSION, SlidePage)
               If ret_macro < 0 Then Return ret_macro
               '----UPICファイル保存-----
               ret_macro = convBMP.UPIC_conv(filepath_working & FILENAME_INPUT & CurrentPage & FILENAME_EXTENSION, filepath_working & FILENAME_OUTPUT & CurrentPage & FILENAME_EXTENSION, printDoc.DefaultPageSettings.Bounds.Width, printDoc.DefaultPageSettings.Bounds.Height)
            Next
         End If
         ' The first converted bitmap is opened only to read its pixel size for the margin
         ' calculation.
         output = Image.FromFile(filepath_working & FILENAME_OUTPUT & 1 & FILENAME_EXTENSION)
         '印刷実行
         getReductRate(printDoc.DefaultPageSettings.Bounds.Width, printDoc.DefaultPageSettings.Bounds.Height, output.Width, output.Height)

         PrintPage = printDoc.PrinterSettings.ToPage - printDoc.PrinterSettings.FromPage + 1
         ' A selection's temp files are numbered from 1, whatever page range was typed.
         CurrentPrintPage = If(printDoc.PrinterSettings.PrintRange = PrintRange.Selection, 1, printDoc.PrinterSettings.FromPage)
         ' Image.FromFile keeps the file open until disposed, so it is released here before the
         ' handler and the later Kill reopen or delete it.
         output.Dispose()
         ' Print runs the whole PrintPage loop before returning, so the temp files are deleted
         ' only after every page has been drawn.
         printDoc.Print()

         'ファイル削除
         Kill(filepath_working & FILENAME_INPUT & "*" & FILENAME_EXTENSION)
         Kill(filepath_working & FILENAME_OUTPUT & "*" & FILENAME_EXTENSION)
      Catch ex As Exception
         ' An exception in export, conversion, printing or file deletion turns the result into -1.
         ret_macro = -1
      End Try
      Return ret_macro
   End Function
   '----------------------------------------------------------------------
   ' 関数名:   Input
   ' 機能:   スライドの画像として必要な部分を切り出し、
   '                  画像ファイルをそれぞれ保存する。
   ' 引数:   filename -保存するファイルを含む文字列
   ' 　　　　　SlidesIndex -保存するスライドインデックス
   ' 戻り値:   i = 0:成功
   '　　　　　　i < 0:エラー
   ' 備考:
   '----------------------------------------------------------------------
   Private Function Input(ByVal filename As String, ByVal SlidesIndex As Integer) As Integer
      Dim ret_macro As Integer = 0
      'エラートラップ
      Try
         Dim exportImageCX As Integer
         Dim exportImageCY As Integer

         Dim slideCX As Single
         Dim slideCY As Single
         Dim slideMaster As PowerPoint.Master

         '----スライドサイズ（単位：ポイント）を取り出す------
         slideMaster = application.ActivePresentation.SlideMaster

         ' Slide size comes from the slide master, in points.
         slideCX = slideMaster.Width
         slideCY = slideMaster.Height

         '----スライドサイズ（単位：ピクセル）に変換する------

         '----面倒でも直値ではなく、好きな大きさに切り出す------
         exportImageCX = CInt(slideCX * PRINT_SIZERATE)
         ' With PRINT_SIZERATE at 1, a 720 x 540 point slide is exported as a 720 x 540 pixel
         ' bitmap.
         exportImageCY = CInt(slideCY * PRINT_SIZERATE)

         ' SlidesIndex is the 1-based slide number in the presentation; the bitmap is written to
         ' filename and overwrites an earlier file of the same name.
         application.ActivePresentation.Slides(SlidesIndex).Export(filename, "bmp", exportImageCX, exportImageCY)

      Catch ex As Exception
         ' Any export failure, such as a slide index out of range, is reported as -16.
         ret_macro = -16
         Return ret_macro
      End Try
      Return ret_macro
   End Function

   '----------------------------------------------------------------------
   ' 関数名:   PrintHandler
   ' 機能:  印刷イベント実行
   ' 引数:   sender-イベントソース(印刷コンポーネント)
   '            e-印刷イベント
   ' 戻り値:   無し
   ' 備考:
   '----------------------------------------------------------------------
   Private Sub PrintHandler(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
      Dim output As Image = Nothing
      Try
         ' Each call draws one sheet and sets HasMorePages. Copies and collation are handled by
         ' moving CurrentPrintPage and PrintedCopies here instead of by the printer.
         If printDoc.PrinterSettings.PrintRange = PrintRange.Selection Then
            '選択した場合のみ、スライドインデックスを選択の順に変えて取得する。
            Dim slidesCount As Integer = selectedSlides.SlideRange.Count
            Dim slidesIndex(slidesCount) As Integer
            Dim cnt As Integer
            For cnt = 1 To slidesCount
               slidesIndex(cnt) = selectedSlides.SlideRange(cnt).SlideIndex
            Next
            'インデックス順に並び替える。
            Array.Sort(slidesIndex)
            ' The sheet image is outputUPIC followed by CurrentPrintPage, matching the numbering
            ' used by the selection export loop.
            output = Image.FromFile(filepath_working & FILENAME_OUTPUT & CurrentPrintPage & FILENAME_EXTENSION)
            'イベントに登録
            e.Graphics.DrawImage(output, e.MarginBounds)
            ' With 3 files and 2 copies, collated output runs 1,2,3,1,2,3 and uncollated output
            ' runs 1,1,2,2,3,3. The job stops once the last file has been drawn with PrintedCopies
            ' equal to PrintCopies.
            If printDoc.PrinterSettings.Collate Then
               If CurrentPrintPage = slidesCount Then
                  If PrintedCopies = PrintCopies Then
                     e.HasMorePages = False
                  Else
                     PrintedCopies = PrintedCopies + 1
                     CurrentPrintPage = 1
                     e.HasMorePages = True
                  End If
               Else
                  If PrintReverse = False Then
                     CurrentPrintPage += 1
                  Else
                     CurrentPrintPage -= 1
                  End If
                  e.HasMorePages = True
               End If
            Else 'COLLATE = false
               If PrintedCopies = PrintCopies Then
                  If CurrentPrintPage = slidesCount Then
                     e.HasMorePages = False
                  Else
                     If PrintReverse = False Then
                        CurrentPrintPage += 1
                     Else
                        CurrentPrintPage -= 1
                     End If
                     PrintedCopies = PRINT_SIZERATE
                     e.HasMorePages = True
                  End If
               Else '印刷部数
                  PrintedCopies = PrintedCopies + 1
                  e.HasMorePages = True
               End If
            End If
         Else
            If printDoc.PrinterSettings.PrintRange = PrintRange.CurrentPage Then
               ' Current-page printing draws file 1 once for each copy.
               output = Image.FromFile(filepath_working & FILENAME_OUTPUT & 1 & FILENAME_EXTENSION)
               e.Graphics.DrawImage(output, e.MarginBounds)
               If PrintedCopies = PrintCopies Then
                  e.HasMorePages = False
               Else '印刷部数
                  PrintedCopies = PrintedCopies + 1
                  e.HasMorePages = True
               End If
            Else
               ' Turns the page number into a file number. With FromPage 3, page 4 reads
               ' outputUPIC2.bmp; with FromPage 5 and ToPage 3, page 4 reads it too.
               output = Image.FromFile(filepath_working & FILENAME_OUTPUT & Math.Abs(CurrentPrintPage - printDoc.PrinterSettings.FromPage) + 1 & FILENAME_EXTENSION)
               e.Graphics.DrawImage(output, e.MarginBounds)
               ' The collated order restarts at FromPage after ToPage is reached. In a reversed
               ' range ToPage is the lower number, so CurrentPrintPage steps down to it.
               If printDoc.PrinterSettings.Collate Then
                  If CurrentPrintPage = printDoc.PrinterSettings.ToPage Then
                     If PrintedCopies = PrintCopies Then
                        e.HasMorePages = False
                     Else
                        PrintedCopies = PrintedCopies + 1
                        CurrentPrintPage = printDoc.PrinterSettings.FromPage
                        e.HasMorePages = True
                     End If
                  Else
                     If PrintReverse = False Then
                        CurrentPrintPage += 1
                     Else
                        CurrentPrintPage -= 1
                     End If
                     e.HasMorePages = True
                  End If
               Else
                  ' Uncollated order draws each page PrintCopies times before moving on, resetting
                  ' PrintedCopies to 1 for the next page.
                  If PrintedCopies = PrintCopies Then
                     If CurrentPrintPage = printDoc.PrinterSettings.ToPage Then
                        e.HasMorePages = False
                     Else
                        If PrintReverse = False Then
                           CurrentPrintPage += 1
                        Else
                           CurrentPrintPage -= 1
                        End If
                        PrintedCopies = PRINT_SIZERATE
                        e.HasMorePages = True
                     End If
                  Else
                     PrintedCopies = PrintedCopies + 1
                     e.HasMorePages = True
                  End If
               End If
            End If
         End If
         ' The bitmap is released after drawing so that UPIC_Print can delete it once printing
         ' ends.
         output.Dispose()
      Catch ex As Exception
         ' A failure shows a message and ends the job at the current sheet.
         MessageBox.Show("印刷実行中にエラーが発生しました。" & vbNewLine & ex.Message)
         e.HasMorePages = False
      End Try
   End Sub

   '----------------------------------------------------------------------
   ' 関数名:　getReductRate
   ' 機能:  画像の縮小率を計算し、マージンを取得する
   ' 引数:   VcbWidth-キャンバスの幅
   '            VcbHeight-キャンバスの高さ
   '            ImgWidth-イメージの幅
   '            ImgHeight-イメージの高さ
   ' 戻り値:   無し
   ' 備考:
   '----------------------------------------------------------------------
   Private Sub getReductRate(ByRef VcbWidth As Integer, ByRef VcbHeight As Integer, ByRef ImgWidth As Integer, ByRef ImgHeight As Integer)
      ' Sets the margins so that MarginBounds, which PrintHandler passes to DrawImage, has the
      ' same aspect ratio as the image. The image therefore prints without stretching.
      Dim Newmargin As New Printing.Margins
      Dim boundsRate As Double      '矩形領域のアスペクト比
      Dim imgRate As Double         ' 画像のアスペクト比

      ' Page aspect ratio. It is compared with the image ratio to decide whether the width or the
      ' height limits the image.
      boundsRate = printDoc.DefaultPageSettings.Bounds.Width / printDoc.DefaultPageSettings.Bounds.Height

      imgRate = ImgWidth / ImgHeight

      Dim size As New Size()

      ' （２）マージン外の領域の計算
      ' 　画像と長辺幅を合わせた場合に、Heightがマージン外から出る場合
      If (boundsRate < imgRate) Then

         'サイズの設定
         size.Width = VcbWidth - printDoc.DefaultPageSettings.HardMarginX * 2
         ' The image is proportionally wider than the page, so its width fills the page less
         ' both hard margins and its height follows. Example: page 1100 x 850, image 720 x 540
         ' (ratio 1.333 > 1.294) and hard margins of 10 give size 1080 x 810, with Left 0,
         ' Right 20, Top 10 and Bottom 30.
         size.Height = size.Width / imgRate

         '左右のマージンをHardまで広げる
         Newmargin.Left = 0
         ' All of the horizontal hard-margin allowance is placed on the right, and the Left margin
         ' is 0.
         Newmargin.Right = (printDoc.DefaultPageSettings.HardMarginX * 2)

         ' 上下のマージンの計算（均等割り付け)
         Newmargin.Top = (VcbHeight - size.Height) / 2 - printDoc.DefaultPageSettings.HardMarginY
         ' Bottom takes whatever height is left, so Top, the image height and Bottom always add up
         ' to the page height.
         Newmargin.Bottom = VcbHeight - (Newmargin.Top + size.Height)
      Else

         'サイズの設定
         size.Height = VcbHeight - printDoc.DefaultPageSettings.HardMarginY * 2
         ' The image is proportionally narrower than the page, so its height fills the page less
         ' both hard margins. Example: page 1100 x 850, image 600 x 800, HardMarginY 25 and
         ' HardMarginX 10 give size 600 x 800, Left 240, Right 260, Top 0 and Bottom 50.
         size.Width = size.Height * imgRate

         ' 左右のマージンの計算（均等割り付け)
         Newmargin.Left = (VcbWidth - size.Width) / 2 - printDoc.DefaultPageSettings.HardMarginX
         ' Right takes the remaining width, so the Left margin, the image width and the Right
         ' margin add up to the page width.
         Newmargin.Right = VcbWidth - (size.Width + Newmargin.Left)

         '上下のマージンをHardまで広げる
         Newmargin.Top = 0
         Newmargin.Bottom = (printDoc.DefaultPageSettings.HardMarginY * 2)
      End If
      ' These margins replace the fixed 10-unit margins set in print(app). They are in place
      ' before printDoc.Print runs.
      printDoc.DefaultPageSettings.Margins = Newmargin
   End Sub

End Class
