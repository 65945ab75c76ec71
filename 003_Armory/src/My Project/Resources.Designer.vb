' Written by hand in the form Visual Studio generates from Resources.resx (the generated file is
' not in the repository): one strongly typed property per resource of "Armory.Resources".

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Armory.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property CreateTableAssetQualXRef() As String
            Get
                Return ResourceManager.GetString("CreateTableAssetQualXRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableAssets() As String
            Get
                Return ResourceManager.GetString("CreateTableAssets", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableAssetTypes() As String
            Get
                Return ResourceManager.GetString("CreateTableAssetTypes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableEmployeeQualXRef() As String
            Get
                Return ResourceManager.GetString("CreateTableEmployeeQualXRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableEmployees() As String
            Get
                Return ResourceManager.GetString("CreateTableEmployees", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableInventoryDetail() As String
            Get
                Return ResourceManager.GetString("CreateTableInventoryDetail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableInventoryMaster() As String
            Get
                Return ResourceManager.GetString("CreateTableInventoryMaster", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableLocations() As String
            Get
                Return ResourceManager.GetString("CreateTableLocations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableQualifications() As String
            Get
                Return ResourceManager.GetString("CreateTableQualifications", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableTagAssociation() As String
            Get
                Return ResourceManager.GetString("CreateTableTagAssociation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableUserAccessLog() As String
            Get
                Return ResourceManager.GetString("CreateTableUserAccessLog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableUsers() As String
            Get
                Return ResourceManager.GetString("CreateTableUsers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableActionLog() As String
            Get
                Return ResourceManager.GetString("CreateTableActionLog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateTableDeletedMobily() As String
            Get
                Return ResourceManager.GetString("CreateTableDeletedMobily", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property renletrologo_Trans() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("renletrologo_Trans", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CyriLin() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CyriLin", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
