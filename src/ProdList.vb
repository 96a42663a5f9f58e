''' <summary>
''' Holds one list entry: a linked Produit, a free-text quantity, a bought flag and the product's
''' key, which is stored alongside the object reference. GetCost prices the entry from the linked
''' product. NeedToSave, GetCost and Export are left out of XML serialization.
''' </summary>
<Serializable()> Public Class ProdList
    Private pProduit As Produit
    Private pQte As String
    Private pIsBought As Boolean
    Private bExport As Boolean
    <Xml.Serialization.XmlIgnore()> Public NeedToSave As Boolean
    Private pKeyProduit As Int32

    Public Property Produit() As Produit
        Get
            Return pProduit
        End Get
        Set(ByVal Value As Produit)
            pProduit = Value
            ' Only a non-Nothing value refreshes the key, so clearing the product keeps the last
            ' KeyProduit.
            If Value IsNot Nothing Then
                pKeyProduit = pProduit.KeyProduit
            End If
        End Set
    End Property
    Public Property Qte() As String
        Get
            Return pQte
        End Get
        Set(ByVal Value As String)
            pQte = Value
        End Set
    End Property
    Public Property isBought() As Boolean
        Get
            Return pIsBought
        End Get
        Set(ByVal Value As Boolean)
            pIsBought = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property GetCost() As Single
        Get
            Try
                If Not IsNumeric(Qte) Then Return 0
                If Me.GetProduit.QuantiteBase <= 0 Then Return 0
                ' Cost is the price per base quantity times Qte. For example, Qte "500",
                ' QuantiteBase 1000 and Prix 4 give 500 / 1000 * 4 = 2. A non-numeric Qte, a
                ' QuantiteBase at or below zero, or a missing product (which makes GetProduit
                ' throw) all give 0.
                Return CDbl(Qte) / Me.GetProduit.QuantiteBase * Me.GetProduit.Prix
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    <Xml.Serialization.XmlIgnore()> _
    Public Property Export() As Boolean
        Get
            Return bExport
        End Get
        Set(ByVal Value As Boolean)
            bExport = Value
        End Set
    End Property
    Public Property KeyProduit() As Int32
        Get
            Return pKeyProduit
        End Get
        Set(ByVal Value As Int32)
            pKeyProduit = Value
        End Set
    End Property

    ''' <summary>
    ''' Passing a Produit replaces the link without touching KeyProduit, unlike the Produit setter.
    ''' With no argument, it just returns the current link.
    ''' </summary>
    Public Function GetProduit(Optional ByVal PrToLink As Produit = Nothing) As Produit
        If PrToLink IsNot Nothing Then
            pProduit = PrToLink
        End If
        Return pProduit
    End Function
End Class
