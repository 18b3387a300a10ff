''' <summary>Folders and solid-colour slide pictures that the tests make.</summary>
Public Module TestFiles

   Public Function NewFolder() As String
      Dim folder As String = Path.Combine(Path.GetTempPath(), "upic-test-" & Guid.NewGuid().ToString("N"))
      Directory.CreateDirectory(folder)
      Return folder
   End Function

   Public Sub SolidPicture(ByVal file As String, ByVal width As Integer, ByVal height As Integer, ByVal colour As Color)
      Using picture As New Bitmap(width, height), g As Graphics = Graphics.FromImage(picture)
         g.Clear(colour)
         picture.Save(file, Imaging.ImageFormat.Png)
      End Using
   End Sub

End Module
