Namespace My.Resources

  'Strongly-typed access to Resources.resx, in the shape that the resource code generator writes.
  <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
  Friend Module Resources

    Private resourceMan As Global.System.Resources.ResourceManager

    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
      Get
        If Object.ReferenceEquals(resourceMan, Nothing) Then
          resourceMan = New Global.System.Resources.ResourceManager("Scanner_2_Keyboard.Resources", GetType(Resources).Assembly)
        End If
        Return resourceMan
      End Get
    End Property

    Friend ReadOnly Property Powered_by_J2_software() As System.Drawing.Bitmap
      Get
        Return CType(ResourceManager.GetObject("Powered_by_J2_software"), System.Drawing.Bitmap)
      End Get
    End Property

  End Module

End Namespace
