Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Gx
Imports Aldenor.Qt.Compiler

Namespace Node.Screens.Elements

    ''' <summary>
    ''' Image link on a screen
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class VeltaLiaScreenElementImageLink : Inherits VeltaLiaScreenElementNode

        ' Required property definitions by each derived type
        Private Shared mvarNodePropertyDefinitions As Base.VeltaLiaNodePropertyDefinitionList


        ''' <summary>
        ''' The <elem> element is the root XmlElement of the <img> GX component
        ''' This XmlElement is created upon the first call to <Generate> method
        ''' </summary>
        ''' <remarks></remarks>
        Private mvarXmlGxImage As System.Xml.XmlElement

        ''' <summary>
        ''' Gets or sets the XmlElement to the <elem> tag in the generated screen file
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property XmlGxImage() As System.Xml.XmlElement
            Get
                Return mvarXmlGxImage
            End Get
            Set(ByVal value As System.Xml.XmlElement)
                mvarXmlGxImage = value
            End Set
        End Property


        ''' <summary>
        ''' Generates the Gx file elements for the image link component on the screen.
        ''' </summary>
        ''' <param name="xmlGxPage"></param>
        ''' <param name="params"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GenerateToGxPage(ByVal xmlGxPage As System.Xml.XmlElement, ByVal params As Global.Aldenor.Qt.Compiler.VeltaLiaCompilerParameters, ByRef strError As String) As System.Xml.XmlElement

            ' The image is named "GxImageLink_" plus ElementTag and placed at this element's X, Y,
            ' Width and Height.
            Dim imageParams As New GxImageParams(params.ScreenGenerator.Station, _
                                                "GxImageLink_" & ElementTag.Value, _
                                                X.Value, Y.Value, Width.Value, Height.Value)

            ' Each call creates a new image under xmlGxPage and replaces the stored reference.
            Me.XmlGxImage = Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Gx.CreateGxImage(xmlGxPage, imageParams, Nothing)

            If LinkToLpid <> String.Empty Then
                ' The binding to LinkToLpid is not written here. It is queued on
                ' params.DeferredLinks with the image as its source and the display text for
                ' failure messages.
                PmGenDeferredLink = New VeltaLiaCompilerLinks.DeferredLink(XmlGxImage, "binding", LinkToLpid, _
                                               "Unable to link from " & Me.LinkFromDisplayText, _
                                               VeltaLiaCompilerLinks.DeferredLink.DeferredLinkType.UI)
                params.DeferredLinks.Add(PmGenDeferredLink)
                Me.SetReportCodeAndNote(VeltaLiaCompilerReportCodes.SignalBlockReportCode.NormalMonitorFileLinkGeneratedInGxPage, _
                    "Linked to " & LinkToLpid)
            Else
                ' The image is still generated without a destination, but is flagged for review.
                Me.SetReportCodeAndNote(VeltaLiaCompilerReportCodes.SignalBlockReportCode.ReviewGxLinkHasNoLpidSpecified, _
                        "No Link Destination specified")
            End If

            Return XmlGxImage
        End Function


    End Class

End Namespace
