' Plain stand-in for the Windows Runtime that the app runs on, with WriteableBitmapEx's methods as
' members of WriteableBitmap; pixels are SkiaSharp's, and there is no screen.
Imports System.IO
Imports SkiaSharp
Imports Windows.Foundation
Imports Windows.UI.Xaml.Input

Namespace Global.Windows.Foundation
    Public Structure Point
        Public X, Y As Double
    End Structure
End Namespace

Namespace Global.Windows.UI
    Public Structure Color
        Public A, R, G, B As Byte
    End Structure

    Public NotInheritable Class Colors
        Public Shared ReadOnly Black As New Color With {.A = 255}
        Public Shared ReadOnly Transparent As New Color
    End Class
End Namespace

Namespace Global.Windows.ApplicationModel.Activation
    Public Class LaunchActivatedEventArgs
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml
    Public Structure Thickness
        Public Left, Top, Right, Bottom As Double

        Public Sub New(left As Double, top As Double, right As Double, bottom As Double)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Structure

    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs
    End Class

    Public Class Application
        Protected Overridable Sub OnLaunched(e As ApplicationModel.Activation.LaunchActivatedEventArgs)
        End Sub

        Public Shared Sub Start(callback As Func(Of Object, Application))
            ' Passes Nothing to the callback and calls OnLaunched at once, in this stub; in UWP
            ' the callback receives an ApplicationInitializationCallbackParams.
            callback(Nothing).OnLaunched(New ApplicationModel.Activation.LaunchActivatedEventArgs)
        End Sub
    End Class

    Public Class Window
        Public Shared ReadOnly Current As New Window
        Public Content As Object

        ''' <summary>
        ''' Does nothing in this stub; in UWP it activates the window.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class UIElement
        ' XAML refuses a negative Width or Height by throwing; so does the conversion to UInteger.
        Public Width, Height As UInteger
        Public Margin As Thickness
        Public Visibility As Visibility
        Public IsEnabled As Boolean = True
        Public Event ManipulationStarted(sender As Object, e As ManipulationStartedRoutedEventArgs)
        Public Event ManipulationDelta(sender As Object, e As ManipulationDeltaRoutedEventArgs)

        ' Stands for the user's drag from (x, y) by (dx, dy).
        Public Sub Drag(x As Double, y As Double, dx As Double, dy As Double)
            RaiseEvent ManipulationStarted(Me, New ManipulationStartedRoutedEventArgs With {.Position = New Point With {.X = x, .Y = y}})
            Dim translation As New Input.ManipulationDelta With {.Translation = New Point With {.X = dx, .Y = dy}}
            RaiseEvent ManipulationDelta(Me, New ManipulationDeltaRoutedEventArgs With {.Delta = translation, .Cumulative = translation})
        End Sub
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Navigation
    Public Class NavigationEventArgs
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Input
    Public Class ManipulationStartedRoutedEventArgs
        Public Position As Point
        Public Handled As Boolean
    End Class

    Public Structure ManipulationDelta
        Public Translation As Point
    End Structure

    Public Class ManipulationDeltaRoutedEventArgs
        Public Delta, Cumulative As ManipulationDelta
        Public Handled As Boolean
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Controls
    Public Class Button
        Inherits UIElement
        Public Event Click(sender As Object, e As RoutedEventArgs)

        ' Stands for the user's tap.
        Public Sub RaiseClick()
            If IsEnabled Then RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class Grid
        Inherits UIElement
    End Class

    Public Class Image
        Inherits UIElement
        Public Source As Object
    End Class

    Public Class Page
        Protected Overridable Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        End Sub

        Friend Sub NavigatedTo(e As Navigation.NavigationEventArgs)
            OnNavigatedTo(e)
        End Sub
    End Class

    Public Class Frame
        Public Content As Page

        Public Sub Navigate(sourcePageType As Type)
            Content = Activator.CreateInstance(sourcePageType)
            Content.NavigatedTo(New Navigation.NavigationEventArgs)
        End Sub
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Shapes
    Public Class Ellipse
        Inherits UIElement
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Media
    Public Class ImageBrush
        Public ImageSource As Object
    End Class
End Namespace

Namespace Global.Windows.UI.Xaml.Media.Imaging
    Public Class BitmapImage
        ''' <summary>
        ''' Ignores the stream in this stub, so the image stays empty; in UWP SetSource loads the
        ''' picture from the stream.
        ''' </summary>
        Public Sub SetSource(stream As Stream)
        End Sub
    End Class

    Public Class WriteableBitmap
        Public ReadOnly Bitmap As SKBitmap
        Public ReadOnly PixelWidth, PixelHeight As Integer

        Public Sub New(bitmap As SKBitmap)
            Me.Bitmap = bitmap
            PixelWidth = bitmap.Width
            PixelHeight = bitmap.Height
        End Sub

        Public Sub New(pixelWidth As Integer, pixelHeight As Integer)
            Me.New(New SKBitmap(pixelWidth, pixelHeight))
        End Sub

        ''' <summary>
        ''' Does nothing in this stub; in UWP it asks for the bitmap to be redrawn on screen.
        ''' </summary>
        Public Sub Invalidate()
        End Sub

        Public Function FromStream(stream As Stream) As Task(Of WriteableBitmap)
            Return Task.FromResult(New WriteableBitmap(SKBitmap.Decode(stream)))
        End Function

        ' The part of the rectangle that lies inside the bitmap.
        Public Function Crop(x As Integer, y As Integer, width As Integer, height As Integer) As WriteableBitmap
            Dim part As New SKBitmap
            Return New WriteableBitmap(If(Bitmap.ExtractSubset(part, SKRectI.Create(x, y, width, height)), part.Copy(), New SKBitmap))
        End Function

        Public Sub DrawEllipse(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, color As Color)
            DrawOval(x1, y1, x2, y2, color, SKPaintStyle.Stroke)
        End Sub

        Public Sub FillEllipse(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, color As Color)
            DrawOval(x1, y1, x2, y2, color, SKPaintStyle.Fill)
        End Sub

        Public Sub FillEllipseCentered(xc As Integer, yc As Integer, xr As Integer, yr As Integer, color As Color)
            DrawOval(xc - xr, yc - yr, xc + xr, yc + yr, color, SKPaintStyle.Fill)
        End Sub

        ' The colour replaces the pixels, so Transparent clears them.
        Private Sub DrawOval(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, color As Color, style As SKPaintStyle)
            Using canvas As New SKCanvas(Bitmap), paint As New SKPaint With {.Color = New SKColor(color.R, color.G, color.B, color.A), .BlendMode = SKBlendMode.Src, .Style = style}
                canvas.DrawOval(New SKRect(x1, y1, x2, y2), paint)
            End Using
        End Sub
    End Class
End Namespace

Namespace Global.Windows.Storage
    Public Class StorageFile
        Public Path As String

        Public Function OpenReadAsync() As Task(Of Stream)
            Return Task.FromResult(Of Stream)(File.OpenRead(Path))
        End Function
    End Class
End Namespace

Namespace Global.Windows.Storage.Pickers
    Public Enum PickerViewMode
        Thumbnail
    End Enum

    Public Enum PickerLocationId
        PicturesLibrary
    End Enum

    Public Class FileOpenPicker
        Public ViewMode As PickerViewMode
        Public SuggestedStartLocation As PickerLocationId
        ''' <summary>
        ''' Nothing reads this filter in this stub, so any existing file is accepted; in UWP the
        ''' picker lists only files with the extensions in it.
        ''' </summary>
        Public ReadOnly FileTypeFilter As New List(Of String)

        ' Asks for a path on the console; one that names no file, or none, is a cancelled picker.
        Public Function PickSingleFileAsync() As Task(Of StorageFile)
            Console.Write("Open: ")
            Dim path = Console.ReadLine()
            Return Task.FromResult(If(File.Exists(path), New StorageFile With {.Path = path}, Nothing))
        End Function
    End Class
End Namespace
