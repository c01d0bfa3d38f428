' Asks a handler to produce a report from a template file. The handler returns either an XlsFile,
' a Word table, or an error message.
Imports FlexCel.XlsAdapter
Imports DocumentFormat.OpenXml.Wordprocessing

Public Class SwFlexWordFlexcelReportEventArgs
  Inherits EventArgs

  Public TemplateFileName As String = String.Empty
  Public TableWidth As String = String.Empty
  Private mvarFontPercentage As Double = 1.0#
  Public mvarRepeatHeaderRows As Integer = 0

  Public Result As XlsFile = Nothing
  Public ResultTable As Table
  Public ErrorMessage As String = String.Empty

  Public Property FontPercentage As Double
    Get
      Return mvarFontPercentage
    End Get
    Set(value As Double)
      ' A zero or negative value falls back to 1.0: -0.5 becomes 1.0, while 0.8 stays as given.
      If value <= 0 Then
        mvarFontPercentage = 1.0#
      Else
        mvarFontPercentage = value
      End If
    End Set
  End Property

  Public Property RepeatHeaderRows As Integer
    Get
      Return mvarRepeatHeaderRows
    End Get
    Set(value As Integer)
      ' Negative counts are clamped to 0 rows.
      If value < 0 Then
        mvarRepeatHeaderRows = 0
      Else
        mvarRepeatHeaderRows = value
      End If
    End Set
  End Property

  Public Sub New(strFileName As String)
    MyBase.New()
    TemplateFileName = strFileName
  End Sub

End Class
