' Stand-in for PowerPoint and its interop assembly (Microsoft.Office.Interop.PowerPoint), which
' can't be had here. Only the members that the add-in calls, plus what a host needs to open a
' presentation and select slides. A presentation is a list of slide pictures; its slide size is
' the first picture's size, one point a pixel.
Imports System.Drawing

Namespace Microsoft.Office.Interop.PowerPoint

   ''' <summary>Attaches to the one running PowerPoint: every instance shares its presentation and window.</summary>
   Public Class Application
      Private Shared openPresentation As Presentation
      Private Shared openWindow As DocumentWindow

      Public ReadOnly Property ActivePresentation As Presentation
         Get
            Return openPresentation
         End Get
      End Property

      Public ReadOnly Property ActiveWindow As DocumentWindow
         Get
            Return openWindow
         End Get
      End Property

      ''' <summary>The host's part: opens the pictures as the active presentation, nothing selected.</summary>
      Public Sub OpenPictures(ByVal pictureFiles As String())
         openPresentation = New Presentation(pictureFiles)
         openWindow = New DocumentWindow(openPresentation)
      End Sub
   End Class

   Public Class Presentation
      Public ReadOnly Slides As New Slides
      Public ReadOnly PageSetup As New PageSetup
      Public ReadOnly SlideMaster As New Master

      Friend Sub New(ByVal pictureFiles As String())
         For i As Integer = 0 To pictureFiles.Length - 1
            Slides.List.Add(New Slide(pictureFiles(i), i + 1))
         Next
         Using picture As Image = Image.FromFile(pictureFiles(0))
            PageSetup.SlideWidth = picture.Width
            PageSetup.SlideHeight = picture.Height
            SlideMaster.Width = picture.Width
            SlideMaster.Height = picture.Height
         End Using
      End Sub
   End Class

   Public Class PageSetup
      Public SlideWidth As Single
      Public SlideHeight As Single
   End Class

   Public Class Master
      Public Width As Single
      Public Height As Single
   End Class

   Public Class Slides
      Friend ReadOnly List As New List(Of Slide)

      Public ReadOnly Property Count As Integer
         Get
            Return List.Count
         End Get
      End Property

      ''' <summary>1-based, as in PowerPoint.</summary>
      Default Public ReadOnly Property Item(ByVal index As Integer) As Slide
         Get
            Return List(index - 1)
         End Get
      End Property
   End Class

   ''' <summary>Slides in the order they were selected.</summary>
   Public Class SlideRange
      Inherits Slides

      ''' <summary>The first slide's position in the presentation.</summary>
      Public ReadOnly Property SlideIndex As Integer
         Get
            Return Item(1).SlideIndex
         End Get
      End Property
   End Class

   Public Class Slide
      Private ReadOnly pictureFile As String
      Public ReadOnly SlideIndex As Integer

      Friend Sub New(ByVal pictureFile As String, ByVal slideIndex As Integer)
         Me.pictureFile = pictureFile
         Me.SlideIndex = slideIndex
      End Sub

      ''' <summary>Draws the slide's picture at ScaleWidth x ScaleHeight pixels and saves it as a
      ''' bitmap at exactly the path given (the add-in asks only for "bmp").</summary>
      Public Sub Export(ByVal FileName As String, ByVal FilterName As String, ByVal ScaleWidth As Integer, ByVal ScaleHeight As Integer)
         Using picture As Image = Image.FromFile(pictureFile), bmp As New Bitmap(ScaleWidth, ScaleHeight)
            Using g As Graphics = Graphics.FromImage(bmp)
               g.DrawImage(picture, 0, 0, ScaleWidth, ScaleHeight)
            End Using
            bmp.Save(FileName, Imaging.ImageFormat.Bmp)
         End Using
      End Sub
   End Class

   Public Class DocumentWindow
      Private ReadOnly presentation As Presentation
      Private selectedIndices As Integer() = {}

      Friend Sub New(ByVal presentation As Presentation)
         Me.presentation = presentation
      End Sub

      ''' <summary>The slides selected at the moment it is read; a later change does not alter it.</summary>
      Public ReadOnly Property Selection As Selection
         Get
            Dim taken As New Selection
            For Each index As Integer In selectedIndices
               taken.SlideRange.List.Add(presentation.Slides(index))
            Next
            Return taken
         End Get
      End Property

      ''' <summary>The host's part: selects these slides (1-based), in this order.</summary>
      Public Sub SelectSlides(ByVal slideIndices As Integer())
         selectedIndices = slideIndices
      End Sub
   End Class

   Public Class Selection
      Public ReadOnly SlideRange As New SlideRange
   End Class

End Namespace
