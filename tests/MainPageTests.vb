Imports System.IO
Imports SkiaSharp
Imports Win8_WriteableBitmapEx_Ellipse
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Media.Imaging
Imports Xunit

Public Class MainPageTests

    ''' <summary>
    ''' Each console line answers one picker prompt in turn, and the whole launch runs inside
    ''' App.Main, so the page is ready when it returns.
    ''' </summary>
    Shared Function Launch(answers As String) As MainPage
        Console.SetIn(New StringReader(answers))
        App.Main()
        Return CType(Window.Current.Content, Frame).Content
    End Function

    <Fact>
    Sub DragDrawsAndMovesTheSelection()
        Dim page = Launch("blue.png")
        Assert.NotNull(page.Image1.Source)

        page.ContentPanel.Drag(10, 20, 30, 40)
        Assert.Equal(Visibility.Visible, page.Ellipse1.Visibility)
        Assert.True(page.Button1.IsEnabled)
        page.Ellipse1.Drag(0, 0, 5, 6)
        ' The selection began at (10, 20) and moves by (5, 6), so its margin becomes (15, 26).
        Assert.Equal(New Thickness(15, 26, 0, 0), page.Ellipse1.Margin)

        page.ContentPanel.Drag(50, 60, 7, -8)
        ' A drag of (7, -8) is expected to give height 0 rather than a negative size.
        Assert.Equal({7UI, 0UI}, {page.Ellipse1.Width, page.Ellipse1.Height})
    End Sub

    <Fact>
    Sub CropCutsThePictureThatBackOpened()
        ' The empty first line cancels the first picker, so Crop yields nothing; red.png answers
        ' the picker that Back opens.
        Dim page = Launch(vbLf & "red.png" & vbLf)
        Assert.Null(page.Image1.Source)
        page.ContentPanel.Drag(20, 20, 8, 9)
        page.Button1.RaiseClick()
        Assert.Null(page.resultImage.ImageSource)

        page.backButton.RaiseClick()
        page.Button1.RaiseClick()
        Dim crop As WriteableBitmap = page.resultImage.ImageSource
        Assert.Equal({8, 9}, {crop.PixelWidth, crop.PixelHeight})
        Assert.Equal(SKColors.Red, crop.Bitmap.GetPixel(1, 1))
        Assert.Equal(8UI, page.resultEllipse.Width)
        Assert.True(page.saveButton.IsEnabled)
        Dim mask As WriteableBitmap = GetType(MainPage).GetField("myCrop2", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(page)
        Assert.Equal(SKColors.Black, mask.Bitmap.GetPixel(0, 0))
    End Sub

End Class
