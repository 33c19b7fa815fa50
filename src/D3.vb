''' <summary>
''' Mutable holder for three integers, V, X and Y. Each is backed by a private field that starts at
''' 0. They can be set together through the three-argument constructor or one at a time through
''' their properties.
''' </summary>
Public Class D3
    Private gv As Integer = 0
    Private gx As Integer = 0
    Private gy As Integer = 0

    Sub New()
    End Sub
    Sub New(ByVal iv As Integer, ByVal ix As Integer, ByVal iy As Integer)
        gv = iv
        gx = ix
        gy = iy
    End Sub


    Public Property V() As Integer
        Get
            V = gv
        End Get
        Set(ByVal value As Integer)
            gv = value
        End Set
    End Property

    Public Property X() As Integer
        Get
            X = gx
        End Get
        Set(ByVal value As Integer)
            gx = value
        End Set
    End Property

    Public Property Y() As Integer
        Get
            Y = gy
        End Get
        Set(ByVal value As Integer)
            gy = value
        End Set
    End Property

End Class
