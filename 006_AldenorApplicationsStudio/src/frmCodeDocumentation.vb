' Builds HTML documentation by applying an XSLT stylesheet to an XML file, with both paths preset
' on load. Generate writes CompiledDoc.html to the temporary folder and enables View, which opens
' that same path with its default program; errors in either step appear in a message box.
Imports Aldenor.Qt
Imports System.Xml
Imports System.Xml.Xsl

Partial Public Class frmCodeDocumentation

   Sub New()
      MyBase.new()

      'This call is required by the Windows Form Designer.
      Me.InitializeComponent()

      'Add any initialization after the InitializeComponent() call
   End Sub

   Private mvarSavedFile As String

   Private Sub btnGenerate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
      Try
         ' Loading into an XmlDocument only checks that the XML parses, because the transform
         ' reads the file again by name.
         Dim xd As New XmlDocument
         xd.Load(Me.fnbXml.FileName)

         Dim xt As New XslCompiledTransform(True)
         xt.Load(Me.fnbXslt.FileName)
         xt.Transform(Me.fnbXml.FileName, VeltaLiaGlobals.Current.TempFilePath(False) & "CompiledDoc.html")
         Me.btnView.Enabled = True

      Catch err As Exception
         MessageBox.Show(err.Message)
      End Try
   End Sub

   Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
      Try
         System.Diagnostics.Process.Start(VeltaLiaGlobals.Current.TempFilePath(False) & "CompiledDoc.html")
      Catch err As Exception
         MessageBox.Show(err.Message)
      End Try
   End Sub

   Private Sub frmCodeDocumentation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Me.fnbXml.FileName = "C:\Aldenor\Source\ClassLibraries\Source-Qt.Classes\bin\Debug\Source-Qt.xml"
      Me.fnbXslt.FileName = "C:\Aldenor\Source\ClassLibraries\Source-Qt.Classes\Documentation.xsl"
   End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Hiding rather than closing keeps the form and its chosen file names for later use.
        Me.Hide()
    End Sub
End Class
