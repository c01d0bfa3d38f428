' The images of Resources\FormIcons.resources (built from Resources\FormIcons.resx by resgen).
Namespace My.Resources

    Friend Class FormIcons

        ''' <summary>
        ''' Cached manager shared by every property of the class; it starts as Nothing and is built
        ''' on first read.
        ''' </summary>
        Private Shared mvarResourceManager As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' Created on first use and reused after that, so each icon property below goes through one
        ''' manager.
        ''' </summary>
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If mvarResourceManager Is Nothing Then
                    ' The base name must match the embedded resource's root name in this assembly,
                    ' or each GetObject call below raises MissingManifestResourceException.
                    mvarResourceManager = New Global.System.Resources.ResourceManager("Aldenor.Applications.Studio.FormIcons", GetType(FormIcons).Assembly)
                End If
                Return mvarResourceManager
            End Get
        End Property

        ''' <summary>
        ''' Looks the entry up under the current UI culture and casts it; a name with no entry gives
        ''' Nothing, and an entry that is not a Bitmap makes CType throw InvalidCastException.
        ''' </summary>
        Private Shared Function GetBitmap(strName As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(strName), Global.System.Drawing.Bitmap)
        End Function

        ''' <summary>
        ''' Each property below is a one-line lookup through GetBitmap; the string passed must equal
        ''' the entry's name in the resource file, and a mismatch yields Nothing rather than an
        ''' error.
        ''' </summary>
        Friend Shared ReadOnly Property Cut() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Cut")
            End Get
        End Property

        Friend Shared ReadOnly Property Copy() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Copy")
            End Get
        End Property

        Friend Shared ReadOnly Property Paste() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Paste")
            End Get
        End Property

        Friend Shared ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Delete")
            End Get
        End Property

        Friend Shared ReadOnly Property Recycle() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Recycle")
            End Get
        End Property

        Friend Shared ReadOnly Property Undo() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Undo")
            End Get
        End Property

        Friend Shared ReadOnly Property Redo() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Redo")
            End Get
        End Property

        Friend Shared ReadOnly Property Toolbox() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Toolbox")
            End Get
        End Property

        Friend Shared ReadOnly Property Estimate() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Estimate")
            End Get
        End Property

        ''' <summary>
        ''' A property named System hides the System namespace inside this class, which is why every
        ''' type here is written with Global.System.
        ''' </summary>
        Friend Shared ReadOnly Property System() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("System")
            End Get
        End Property

        Friend Shared ReadOnly Property Plus() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Plus")
            End Get
        End Property

        Friend Shared ReadOnly Property Minus() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Minus")
            End Get
        End Property

    End Class

End Namespace
