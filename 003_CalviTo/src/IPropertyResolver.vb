''' <summary>
''' What PropertyResolver implements: it resolves property changes of a layout and its layers.
''' </summary>
Public Interface IPropertyResolver
End Interface

''' <summary>A layout, as PropertyResolver holds it.</summary>
Public Class Layout
End Class

''' <summary>A layer of a layout, as PropertyResolver holds it.</summary>
Public Class Layer
End Class
