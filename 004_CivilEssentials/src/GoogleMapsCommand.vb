Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Opens the map-import window on a model that starts from the API key saved in the registry.
''' </summary>
Public Class GoogleMapsCommand
    <CommandMethod("ce_googlemaps")>
    Public Sub ce_googlemaps()
        Dim model As New GoogleMapsModel With {.ApiKey = GoogleMapsModel.GetAPIKey()}
        ' Cancel puts the saved key back.
        model.ApiKeySaved = model.ApiKey
        Dim window As New GoogleMapsWindow With {.DataContext = model}
        window.ShowDialog()
    End Sub
End Class
