''' <summary>
''' Implementation of PropertyResolver provide the management of layout and layers when a property change.
''' prevent updating of database 
''' </summary>
''' <remarks></remarks>
''' 
Public Class PropertyResolver

    Implements IPropertyResolver


    ''' <summary>
    ''' The layout, its layers and the background layer are held per instance of this resolver.
    ''' </summary>
    Private layermap As Dictionary(Of String, Integer)

    Private layers As Dictionary(Of Integer, Layer)
    Private layout As CalviTo.Layout
    Private background As CalviTo.Layer
End Class
