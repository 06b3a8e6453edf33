Namespace My.Resources

    ''' <summary>
    ''' Les ressources de Resources.resx que le programme lit : l'icône du systray et les témoins de Statut.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MinimaxiBis.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly noaa As System.Drawing.Icon = CType(ResourceManager.GetObject("noaa"), System.Drawing.Icon)
        Friend ReadOnly led_rouge As System.Drawing.Bitmap = CType(ResourceManager.GetObject("led_rouge"), System.Drawing.Bitmap)
        Friend ReadOnly led_vert As System.Drawing.Bitmap = CType(ResourceManager.GetObject("led_vert"), System.Drawing.Bitmap)
        Friend ReadOnly led_noire As System.Drawing.Bitmap = CType(ResourceManager.GetObject("led_noire"), System.Drawing.Bitmap)
    End Module
End Namespace
