' Parses a small manifest text and checks that an entry value holding a colon is kept whole. The
' text has a main section, then one named entry section, with blank lines between them.
Imports Aldenor.Qt
Imports Xunit

Public Class JarManifestTests
  <Fact>
  Public Sub EntryValueThatHoldsAColonIsKeptWhole()
    Dim manifest As New SwJavaJarFileManifest
    Dim strContents As String = String.Join(vbCrLf, New String() {
      "Niagara-Module-Name: pumps",
      "",
      "Name: com/example/pumps/BPump.class",
      "Niagara-Icon: module://icons/x16/pump.png",
      "Niagara-Display-Name: Pump",
      ""})
    ' An empty return string means the manifest was read without error.
    Assert.Equal("", manifest.ReadManifestFileContents(strContents))
    Assert.Equal(1, manifest.Entries.Count)
    Assert.Equal("module://icons/x16/pump.png", manifest.Entries(0).NiagaraIcon)
    Assert.Equal("Pump", manifest.Entries(0).NiagaraDisplayName)
  End Sub
End Class
