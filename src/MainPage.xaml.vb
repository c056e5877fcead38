' Lets the user pick an image, drag on the content panel to draw an elliptical selection, move it,
' and then crop the image to the ellipse's bounding box. Opening the page and the back button both
' run the file picker, and the chosen file is kept in myFile so Button1 can decode it again.
' Handlers on the ellipse mark their events handled, so dragging the ellipse moves it instead of
' starting a new selection. The crop uses the ellipse margin as its top-left corner and the
' ellipse size as its width and height.
Imports Windows.UI
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls
Imports Windows.UI.Xaml.Input
Imports Windows.UI.Xaml.Media.Imaging
Imports System.Runtime.InteropServices.WindowsRuntime


Public NotInheritable Class MainPage
    Inherits Page

    Dim myBmp As New BitmapImage
    Private myFile As Windows.Storage.StorageFile
    Private myPicture, myCrop, myCrop2 As WriteableBitmap

    Dim myColor As Color

    Protected Overrides Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        ImageSelect()
    End Sub


    Private Sub ContentPanel_ManipulationDelta(sender As Object, e As ManipulationDeltaRoutedEventArgs) Handles ContentPanel.ManipulationDelta
        ' Size comes from the cumulative drag since the start point. The empty Catch discards any
        ' exception from these assignments and leaves the ellipse as it was.
        Try
            Ellipse1.Width = e.Cumulative.Translation.X
            Ellipse1.Height = e.Cumulative.Translation.Y

        Catch

        End Try
    End Sub

    Private Sub ContentPanel_ManipulationStarted(sender As Object, e As ManipulationStartedRoutedEventArgs) Handles ContentPanel.ManipulationStarted
        ' A drag from (50,40) by (100,60) places the ellipse at 50,40 with size 100x60. Width and
        ' height are reset so each new drag starts from zero.
        Ellipse1.Margin = New Thickness(e.Position.X, e.Position.Y, 0, 0)
        Ellipse1.Width = 0
        Ellipse1.Height = 0
        Ellipse1.Visibility = Windows.UI.Xaml.Visibility.Visible
        Button1.IsEnabled = True
    End Sub

    Private Sub Ellipse1_ManipulationDelta(sender As Object, e As ManipulationDeltaRoutedEventArgs) Handles Ellipse1.ManipulationDelta
        ' Delta is the change since the last event, so adding it to the margin moves the ellipse
        ' by the drag amount.
        Ellipse1.Margin = New Thickness(Ellipse1.Margin.Left + e.Delta.Translation.X, Ellipse1.Margin.Top + e.Delta.Translation.Y, 0, 0)
        e.Handled = True

    End Sub

    Private Sub Ellipse1_ManipulationStarted(sender As Object, e As ManipulationStartedRoutedEventArgs) Handles Ellipse1.ManipulationStarted
        ' Handling this keeps the panel's start handler from resetting the ellipse.
        e.Handled = True
    End Sub

    Private Sub backButton_Click(sender As Object, e As RoutedEventArgs) Handles backButton.Click
        ImageSelect()
        Button1.IsEnabled = True
    End Sub

    Private Async Sub ImageSelect()

        Dim openPicker As New Windows.Storage.Pickers.FileOpenPicker()

        openPicker.ViewMode = Windows.Storage.Pickers.PickerViewMode.Thumbnail
        openPicker.SuggestedStartLocation = Windows.Storage.Pickers.PickerLocationId.PicturesLibrary

        openPicker.FileTypeFilter.Add("*")

        myFile = Await openPicker.PickSingleFileAsync()

        ' If the picker is cancelled, myFile becomes Nothing and Button1 returns early.
        If Not myFile Is Nothing Then
            Using stream = Await myFile.OpenReadAsync()
                myBmp.SetSource(stream)
            End Using
            Image1.Source = myBmp
        End If

    End Sub

    Private Async Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        If myFile Is Nothing Then
            Return
        End If

        Dim myBitmap As New WriteableBitmap(Ellipse1.Width, Ellipse1.Height)

        Using stream = Await myFile.OpenReadAsync()
            myPicture = Await myBitmap.FromStream(stream)
        End Using

        myColor = Colors.Black

        ' Two separate crops let myCrop be displayed unchanged while myCrop2 is drawn on.
        myCrop = myPicture.Crop(Ellipse1.Margin.Left, Ellipse1.Margin.Top, Ellipse1.Width, Ellipse1.Height)
        myCrop2 = myPicture.Crop(Ellipse1.Margin.Left, Ellipse1.Margin.Top, Ellipse1.Width, Ellipse1.Height)

        resultEllipse.Width = Ellipse1.Width
        resultEllipse.Height = Ellipse1.Height
        resultImage.ImageSource = myCrop

        myCrop2.DrawEllipse(0, 0, Ellipse1.Width, Ellipse1.Height, myColor)

        myCrop2.FillEllipseCentered(Ellipse1.Width / 2, Ellipse1.Height / 2, Ellipse1.Width * 2, Ellipse1.Height * 2, myColor)

        myCrop2.FillEllipse(0, 0, myCrop.PixelWidth, myCrop.PixelHeight, Colors.Transparent)

        saveButton.IsEnabled = True

        ' Invalidate makes the pixel changes appear on screen.
        myCrop.Invalidate()
        myCrop2.Invalidate()

    End Sub


End Class
