Namespace My.Resources
    ' Strongly typed access to My Project/Resources.resx, as Visual Studio generates it.
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Oversigtskort.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property HelpIcon2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpIcon2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("save1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property open() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("open", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property print() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("print", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property adminejendomme() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("adminejendomme", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property placerbygning() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("placerbygning", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delflade() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delflade", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property opretfladeselvstaendigejendom() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("opretfladeselvstaendigejendom", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property overfoerflade() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("overfoerflade", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property skiftfarve() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("skiftfarve", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zoomextents() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("zoomextents", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pan() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pan", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zoomout() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("zoomout", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zoomin() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("zoomin", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
