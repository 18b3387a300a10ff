Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class PrintTests

   ''' <summary>Clicks the ribbon's button, answers the print dialog, saves to a file and reads the pages back.</summary>
   Private Shared Function PrintFromButton(ByVal folder As String, ByVal printAnswer As Action(Of Form)) As List(Of String)
      Dim printFile As String = Path.Combine(folder, "out.prn")
      Dim button = Host.LoadedPrintButton()
      ' The answers are used in order: the print dialog first, then the save dialog that
      ' print-to-file opens. Answering also fails if either answer is left unused.
      Host.Answering(Sub() button.PerformClick(), printAnswer, Host.SaveAs(printFile))
      Return Host.PrintedPages(printFile)
   End Function

   <Fact>
   Public Sub AllSlidesWithCopiesCollatedOrNotOnThePagesOrientation()
      Dim folder As String = Host.OpenSlides(3, 400, 300)
      ' Three 400x300 slides, two copies collated: the whole set runs twice, landscape because the
      ' slides are wider than tall. Afterwards the temp folder must be empty.
      Assert.Equal({"1L", "2L", "3L", "1L", "2L", "3L"}, PrintFromButton(folder, Host.PrintDialogAnswer("&All", copies:=2, collate:=True)))
      Assert.Empty(Directory.GetFiles(Path.Combine(folder, "temp")))

      folder = Host.OpenSlides(3, 300, 400)
      ' Uncollated portrait slides: each slide prints twice in a row before the next.
      Assert.Equal({"1P", "1P", "2P", "2P", "3P", "3P"}, PrintFromButton(folder, Host.PrintDialogAnswer("&All", copies:=2, collate:=False)))
   End Sub

   <Fact>
   Public Sub APageRangePrintsThoseSlides()
      Dim folder As String = Host.OpenSlides(4, 400, 300)
      ' Pages 2 to 3 of four slides prints only slides 2 and 3.
      Assert.Equal({"2L", "3L"}, PrintFromButton(folder, Host.PrintDialogAnswer("Pa&ges", 2, 3)))
   End Sub

   <Fact>
   Public Sub SelectionPrintsInSlideOrderAndNeedsASelectedSlide()
      Dim folder As String = Host.OpenSlides(3, 400, 300)
      ' The stub Application keeps its presentation in Shared fields, so this instance sees the
      ' slides OpenSlides opened.
      Dim app As New PowerPoint.Application
      app.ActiveWindow.SelectSlides({3, 1})
      ' Selected as 3 then 1 but printed as 1 then 3, so output follows slide order, not selection
      ' order.
      Assert.Equal({"1L", "3L"}, PrintFromButton(folder, Host.PrintDialogAnswer("&Selection")))

      app.ActiveWindow.SelectSlides({})
      Dim code As Integer
      ' Only the print dialog is answered, since an empty selection must end with -17 before any
      ' save dialog opens.
      Host.Answering(Sub() code = New UPIC_print().print(app), Host.PrintDialogAnswer("&Selection"))
      Assert.Equal(-17, code)
   End Sub

   <Fact>
   Public Sub CancellingTheSaveDialogOrAnErrorReturnsANegativeCode()
      Dim folder As String = Host.OpenSlides(2, 400, 300)
      Dim code As Integer
      Host.Answering(Sub() code = New UPIC_print().print(New PowerPoint.Application), Host.PrintDialogAnswer("&All"), AddressOf Host.Cancel)
      Assert.Equal(-18, code)
      ' Only the two slide pictures remain, so cancelling leaves no print file and nothing in
      ' temp.
      Assert.Equal(2, Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Length)

      Assert.True(New UPIC_print().print(Nothing) < 0)
   End Sub

End Class
