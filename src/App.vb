Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

NotInheritable Class App
    Inherits Application

    Shared Sub Main()
        Application.Start(Function(p) New App())
    End Sub

    Protected Overrides Sub OnLaunched(e As Windows.ApplicationModel.Activation.LaunchActivatedEventArgs)
        Dim rootFrame As New Frame
        ' The frame becomes the window content before navigating, so the page created by Navigate
        ' is shown inside it, and Activate then brings the window up.
        Window.Current.Content = rootFrame
        rootFrame.Navigate(GetType(MainPage))
        Window.Current.Activate()
    End Sub

End Class
