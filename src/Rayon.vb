''' <summary>
''' Describes a department by display name, sort order, image source and numeric key. Produit refers
''' to it both by object and by KeyRayon, and copies the key in GetRayon. NeedToSave is left out of
''' XML serialization.
''' </summary>
<Serializable()> Public Class Rayon
    ''' <summary>
    ''' Fixed department names for callers to use. This class never assigns them to Nom itself.
    ''' </summary>
    Public Const R_FRUITS_LEGUMES As String = "Fruits et légumes"
    Public Const R_POISSONERIE As String = "Poissonnerie"
    Public Const R_BOUCHERIE As String = "Boucherie"
    Public Const R_SURGELES As String = "Surgelés"
    Public Const R_CHARCUT As String = "Charcuterie"
    Public Const R_CREME As String = "Crèmerie"
    Public Const R_FROMAGE As String = "Fromagerie"
    Public Const R_TOILETTE As String = "Toilette"
    Public Const R_BLERIZ As String = "Blé, Riz"
    Public Const R_PETITDEJ As String = "Petit déjeuner"
    Public Const R_HUILE As String = "Huile Vinaigre sauces"
    Private pNom As String
    Private pOrdre As Int16
    Private pImgSrc As String
    <Xml.Serialization.XmlIgnore()> Public NeedToSave As Boolean
    ''' <summary>
    ''' Produit.GetRayon copies this value into the product's KeyRayon, so the product's key
    ''' reflects whatever is set here at the time of linking.
    ''' </summary>
    Private pKeyRayon As Int32

    Public Property Nom() As String
        Get
            Return pNom
        End Get
        Set(ByVal Value As String)
            pNom = Value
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
    Public Property ImgSrc() As String
        Get
            Return pImgSrc
        End Get
        Set(ByVal Value As String)
            pImgSrc = Value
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
End Class
