''' <summary>
''' Describes a product by price, base quantity and unit, linked to a Rayon both as an object and
''' through KeyRayon. Prices apply per QuantiteBase, which the setter keeps from being zero.
''' GetRayon copies the key from the linked Rayon. NeedToSave and Export are excluded from XML
''' output.
''' </summary>
<Serializable()> Public Class Produit
    Private pNom As String
    Private pRayon As Rayon
    Private pImgSrc As String
    Private pPrix As Single
    Private pQuantiteBase As Single
    Private pUnite As String
    Private pOrdre As Int16
    Private bExport As Boolean
    Private bRecycle As Boolean
    <Xml.Serialization.XmlIgnore()> Public NeedToSave As Boolean
    ''' <summary>
    ''' Keys are serialized next to the object references. The Rayon setter leaves pKeyRayon
    ''' unchanged; only GetRayon updates it.
    ''' </summary>
    Private pKeyProduit, pKeyRayon As Int32

    Public Sub New()
        Me.Prix = 0.0
        ' This goes through the QuantiteBase setter, so assigning 0.0 leaves a new product with a
        ' base quantity of 1.
        Me.QuantiteBase = 0.0
        Me.Unite = ""
        Export = False
        Recycle = False
    End Sub
    Public Property Nom() As String
        Get
            Return pNom
        End Get
        Set(ByVal Value As String)
            pNom = Value
        End Set
    End Property
    Public Property Rayon() As Rayon
        Get
            Return pRayon
        End Get
        Set(ByVal Value As Rayon)
            pRayon = Value
        End Set
    End Property
    Public Property ImgSrc() As String
        Get
            Return pImgSrc
        End Get
        Set(ByVal Value As String)
            pImgSrc = Value
        End Set
    End Property
    Public Property Prix() As Single
        Get
            Return pPrix
        End Get
        Set(ByVal Value As Single)
            pPrix = Value
        End Set
    End Property
    Public Property QuantiteBase() As Single
        Get
            Return pQuantiteBase
        End Get
        Set(ByVal Value As Single)
            ' Zero becomes 1 so that dividing by the base quantity never divides by zero. Negative
            ' values are stored as given, and ProdList.GetCost prices them at 0.
            If Value = 0 Then Value = 1
            pQuantiteBase = Value
        End Set
    End Property
    Public Property Unite() As String
        Get
            Return Me.pUnite
        End Get
        Set(ByVal Value As String)
            pUnite = Value
        End Set
    End Property
    Public Property Ordre() As Int16
        Get
            Return pOrdre
        End Get
        Set(ByVal Value As Int16)
            pOrdre = Value
        End Set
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
    Public Property Recycle() As Boolean
        Get
            Return bRecycle
        End Get
        Set(ByVal Value As Boolean)
            bRecycle = Value
        End Set
    End Property
    Public Property KeyRayon() As Int32
        Get
            Return pKeyRayon
        End Get
        Set(ByVal Value As Int32)
            pKeyRayon = Value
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

    Public Function GetRayon(Optional ByVal RayonToLink As Rayon = Nothing) As Rayon
        If RayonToLink IsNot Nothing Then
            pRayon = RayonToLink
        End If
        ' This runs on every call, so the key is refreshed from the Rayon even when no argument is
        ' passed. If no Rayon is linked and none is passed, reading KeyRayon fails on Nothing.
        pKeyRayon = pRayon.KeyRayon
        Return pRayon
    End Function
End Class
