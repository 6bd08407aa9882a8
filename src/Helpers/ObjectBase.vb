' Base for bindable objects: subclasses call RaisePropertyChanged with a property name to update
' bindings, and Clone returns a shallow copy whose reference fields still point at the same
' objects.
Imports System.ComponentModel

Namespace Helpers
Public MustInherit Class ObjectBase
    Implements INotifyPropertyChanged, ICloneable


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
