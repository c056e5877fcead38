' Stand-in for what the XAML compiler makes of MainPage.xaml: its named elements, with the
' attributes that the code depends on.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

Partial Class MainPage
    Friend WithEvents Button1 As New Button With {.IsEnabled = False}
    Friend WithEvents backButton As New Button
    Friend WithEvents saveButton As New Button With {.IsEnabled = False}
    Friend WithEvents resultEllipse As New Shapes.Ellipse
    Friend WithEvents resultImage As New Media.ImageBrush
    Friend WithEvents ContentPanel As New Grid
    Friend WithEvents Image1 As New Image
    Friend WithEvents Ellipse1 As New Shapes.Ellipse With {.Visibility = Visibility.Collapsed}
End Class
