Imports Microsoft.Win32

Public Class RibbonTests

   ''' <summary>The button's label after Load, with InstallLocation set in a registry of the test's own.</summary>
   Private Shared Function LabelAfterLoad(ByVal installLocation As String) As String
      ' Points Mono's registry at the test's own folder, so the key written below never touches a
      ' shared registry.
      Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Host.Registry)
      Using key As RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\PLUS\UpicNotepadOffice")
         key.SetValue("InstallLocation", installLocation)
      End Using
      Return Host.LoadedPrintButton().Label
   End Function

   <Fact>
   Public Sub LabelComesFromTheIniInTheInstallFolder()
      Dim folder As String = Host.NewFolder()
      ' ID001 appears first under another section and ID000 under MENU_STRING, so only ID001
      ' inside [MENU_STRING] may give the label.
      File.WriteAllText(folder & "\UpicNotepadOffice.ini",
                        "[OTHER]" & vbLf & "ID001=wrong" & vbLf & "[MENU_STRING]" & vbLf & "ID000=no" & vbLf & "ID001=プリント" & vbLf)
      Assert.Equal("プリント", LabelAfterLoad(folder))
   End Sub

   <Fact>
   Public Sub LabelStaysDefaultWithoutTheIni()
      ' An install folder with no ini keeps the built-in label.
      Assert.Equal("印刷", LabelAfterLoad(Host.NewFolder()))
   End Sub

End Class
