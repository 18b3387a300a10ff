Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>The host's and the user's part for the tests: slides opened in PowerPoint, the ribbon
''' loaded, the add-in's dialogs answered from a WinForms timer, and the printed pages read back.</summary>
Public Module Host

   Public ReadOnly Registry As String = NewFolder()
   Private ReadOnly SlideColours As Color() = {Color.Red, Color.Lime, Color.Blue, Color.Yellow}

   Public Function NewFolder() As String
      Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "upic-test-" & Guid.NewGuid().ToString("N"))).FullName
   End Function

   Public Sub SolidPicture(ByVal file As String, ByVal width As Integer, ByVal height As Integer, ByVal colour As Color)
      Using picture As New Bitmap(width, height), g As Graphics = Graphics.FromImage(picture)
         g.Clear(colour)
         picture.Save(file, Imaging.ImageFormat.Png)
      End Using
   End Sub

   ''' <summary>Opens solid-colour slides of this size; the add-in's temp folder is "temp" in the folder returned.</summary>
   Public Function OpenSlides(ByVal count As Integer, ByVal width As Integer, ByVal height As Integer) As String
      Dim folder As String = NewFolder()
      Dim files(count - 1) As String
      For i As Integer = 0 To count - 1
         files(i) = Path.Combine(folder, "slide" & i + 1 & ".png")
         SolidPicture(files(i), width, height, SlideColours(i))
      Next
      Call New PowerPoint.Application().OpenPictures(files)
      Environment.SetEnvironmentVariable("temp", Directory.CreateDirectory(Path.Combine(folder, "temp")).FullName & "/")
      Return folder
   End Function

   ''' <summary>The ribbon's one button, after the ribbon is made and loaded as the host does.</summary>
   Public Function LoadedPrintButton() As RibbonButton
      Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Registry)
      Dim ribbon As New UPIC_ribbon1
      ribbon.RaiseLoad()
      Return ribbon.Tabs(0).Groups(0).Items(0)
   End Function

   ''' <summary>Runs action, answering each dialog it opens with the next answer; any other dialog is closed.</summary>
   Public Sub Answering(ByVal action As Action, ByVal ParamArray answers As Action(Of Form)())
      Dim pending As New Queue(Of Action(Of Form))(answers)
      Dim seen As New List(Of Form)
      Using timer As New Timer With {.Interval = 100}
         AddHandler timer.Tick,
            Sub()
               For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                  If dialog.Visible AndAlso Not seen.Contains(dialog) Then
                     seen.Add(dialog)
                     If pending.Count > 0 Then pending.Dequeue()(dialog) Else dialog.Close()
                  End If
               Next
            End Sub
         timer.Start()
         action()
      End Using
      Assert.Empty(pending)
   End Sub

   ''' <summary>Mono's print dialog: the range by its button's text, pages, copies and collation, to a file or not.</summary>
   Public Function PrintDialogAnswer(ByVal range As String, Optional ByVal fromPage As Integer = 0, Optional ByVal toPage As Integer = 0,
                                     Optional ByVal copies As Integer = 1, Optional ByVal collate As Boolean = True) As Action(Of Form)
      Return Sub(dialog)
                Dim controls As List(Of Control) = AllControls(dialog)
                If fromPage > 0 Then
                   Dim pages As List(Of Control) = controls.Where(Function(c) TypeOf c Is TextBox AndAlso c.Parent.Text = "Print range").ToList()
                   pages(0).Text = fromPage.ToString()
                   pages(1).Text = toPage.ToString()
                End If
                CType(controls.First(Function(c) c.Text = range), RadioButton).Checked = True
                controls.OfType(Of NumericUpDown)().First().Value = copies
                CType(controls.First(Function(c) c.Text = "C&ollate"), CheckBox).Checked = collate
                CType(controls.First(Function(c) c.Text = "Print to fil&e"), CheckBox).Checked = True
                CType(dialog.AcceptButton, Button).PerformClick()
             End Sub
   End Function

   ''' <summary>Mono's save dialog, given a file name.</summary>
   Public Function SaveAs(ByVal file As String) As Action(Of Form)
      Return Sub(dialog)
                AllControls(dialog).First(Function(c) c.Text = "output.prn").Text = file
                CType(dialog.AcceptButton, Button).PerformClick()
             End Sub
   End Function

   Public Sub Cancel(ByVal dialog As Form)
      CType(dialog.CancelButton, Button).PerformClick()
   End Sub

   Private Function AllControls(ByVal parent As Control) As List(Of Control)
      Dim found As New List(Of Control)
      For Each child As Control In parent.Controls
         found.Add(child)
         found.AddRange(AllControls(child))
      Next
      Return found
   End Function

   ''' <summary>The PostScript file's pages rendered by Ghostscript: for each, the number of the
   ''' slide whose colour fills its middle, and "L" or "P" for a landscape or portrait page.</summary>
   Public Function PrintedPages(ByVal printFile As String) As List(Of String)
      Dim folder As String = NewFolder()
      Process.Start("gs", "-q -dSAFER -dBATCH -dNOPAUSE -sDEVICE=png16m -r10 -o """ & folder & "/%03d.png"" """ & printFile & """").WaitForExit()
      Dim pages As New List(Of String)
      For Each pageFile As String In Directory.GetFiles(folder).OrderBy(Function(f) f)
         Using page As New Bitmap(pageFile)
            Dim middle As Color = page.GetPixel(page.Width \ 2, page.Height \ 2)
            Dim slide As Integer = Array.FindIndex(SlideColours, Function(c) Math.Abs(CInt(c.R) - middle.R) + Math.Abs(CInt(c.G) - middle.G) + Math.Abs(CInt(c.B) - middle.B) < 150) + 1
            pages.Add(slide & If(page.Width > page.Height, "L", "P"))
         End Using
      Next
      Return pages
   End Function

End Module
