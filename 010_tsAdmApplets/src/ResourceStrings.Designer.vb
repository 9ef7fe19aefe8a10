Option Strict On
Option Explicit On

Imports System

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class ResourceStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(StringResolver.DecodeString(1237667178), GetType(ResourceStrings).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    Friend Shared Function GetCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    Friend Shared Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend Shared Function GetText001() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667159), resourceCulture)
    End Function

    Friend Shared Function GetText002() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667141), resourceCulture)
    End Function

    Friend Shared Function GetText003() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667127), resourceCulture)
    End Function

    Friend Shared Function GetText004() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667117), resourceCulture)
    End Function

    Friend Shared Function GetText005() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667089), resourceCulture)
    End Function

    Friend Shared Function GetText006() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667079), resourceCulture)
    End Function

    Friend Shared Function GetText007() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668592), resourceCulture)
    End Function

    Friend Shared Function GetText008() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668581), resourceCulture)
    End Function

    Friend Shared Function GetText009() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668565), resourceCulture)
    End Function

    Friend Shared Function GetText010() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668547), resourceCulture)
    End Function

    Friend Shared Function GetText011() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668521), resourceCulture)
    End Function

    Friend Shared Function GetText012() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668499), resourceCulture)
    End Function

    Friend Shared Function GetText013() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668473), resourceCulture)
    End Function

    Friend Shared Function GetText014() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668448), resourceCulture)
    End Function

    Friend Shared Function GetText015() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668416), resourceCulture)
    End Function

    Friend Shared Function GetText016() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668391), resourceCulture)
    End Function

    Friend Shared Function GetText017() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668358), resourceCulture)
    End Function

    Friend Shared Function GetText018() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668838), resourceCulture)
    End Function

    Friend Shared Function GetText019() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668801), resourceCulture)
    End Function

    Friend Shared Function GetText020() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668768), resourceCulture)
    End Function

    Friend Shared Function GetText021() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668730), resourceCulture)
    End Function

    Friend Shared Function GetText022() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668705), resourceCulture)
    End Function

    Friend Shared Function GetText023() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668666), resourceCulture)
    End Function

    Friend Shared Function GetText024() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668638), resourceCulture)
    End Function

    Friend Shared Function GetText025() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668609), resourceCulture)
    End Function

    Friend Shared Function GetText026() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668083), resourceCulture)
    End Function

    Friend Shared Function GetText027() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668062), resourceCulture)
    End Function

    Friend Shared Function GetText028() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668027), resourceCulture)
    End Function

    Friend Shared Function GetText029() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668007), resourceCulture)
    End Function

    Friend Shared Function GetText030() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667978), resourceCulture)
    End Function

    Friend Shared Function GetText031() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667959), resourceCulture)
    End Function

    Friend Shared Function GetText032() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667913), resourceCulture)
    End Function

    Friend Shared Function GetText033() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667893), resourceCulture)
    End Function

    Friend Shared Function GetText034() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237667860), resourceCulture)
    End Function

    Friend Shared Function GetText035() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668342), resourceCulture)
    End Function

    Friend Shared Function GetText036() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668315), resourceCulture)
    End Function

    Friend Shared Function GetText037() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668291), resourceCulture)
    End Function

    Friend Shared Function GetText038() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668267), resourceCulture)
    End Function

    Friend Shared Function GetText039() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668254), resourceCulture)
    End Function

    Friend Shared Function GetText040() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668227), resourceCulture)
    End Function

    Friend Shared Function GetText041() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668210), resourceCulture)
    End Function

    Friend Shared Function GetText042() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668190), resourceCulture)
    End Function

    Friend Shared Function GetText043() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668154), resourceCulture)
    End Function

    Friend Shared Function GetText044() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668114), resourceCulture)
    End Function

    Friend Shared Function GetText045() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669623), resourceCulture)
    End Function

    Friend Shared Function GetText046() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669595), resourceCulture)
    End Function

    Friend Shared Function GetText047() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669582), resourceCulture)
    End Function

    Friend Shared Function GetText048() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669555), resourceCulture)
    End Function

    Friend Shared Function GetText049() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669540), resourceCulture)
    End Function

    Friend Shared Function GetText050() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669507), resourceCulture)
    End Function

    Friend Shared Function GetText051() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669481), resourceCulture)
    End Function

    Friend Shared Function GetText052() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669462), resourceCulture)
    End Function

    Friend Shared Function GetText053() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669418), resourceCulture)
    End Function

    Friend Shared Function GetText054() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669387), resourceCulture)
    End Function

    Friend Shared Function GetText055() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669873), resourceCulture)
    End Function

    Friend Shared Function GetText056() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669842), resourceCulture)
    End Function

    Friend Shared Function GetText057() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669829), resourceCulture)
    End Function

    Friend Shared Function GetText058() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669804), resourceCulture)
    End Function

    Friend Shared Function GetText059() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669769), resourceCulture)
    End Function

    Friend Shared Function GetText060() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669752), resourceCulture)
    End Function

    Friend Shared Function GetText061() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669742), resourceCulture)
    End Function

    Friend Shared Function GetText062() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669726), resourceCulture)
    End Function

    Friend Shared Function GetText063() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669696), resourceCulture)
    End Function

    Friend Shared Function GetText064() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669673), resourceCulture)
    End Function

    Friend Shared Function GetText065() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669651), resourceCulture)
    End Function

    Friend Shared Function GetText066() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669106), resourceCulture)
    End Function

    Friend Shared Function GetText067() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669078), resourceCulture)
    End Function

    Friend Shared Function GetText068() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669051), resourceCulture)
    End Function

    Friend Shared Function GetText069() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669034), resourceCulture)
    End Function

    Friend Shared Function GetText070() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669015), resourceCulture)
    End Function

    Friend Shared Function GetText071() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668998), resourceCulture)
    End Function

    Friend Shared Function GetText072() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668970), resourceCulture)
    End Function

    Friend Shared Function GetText073() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668959), resourceCulture)
    End Function

    Friend Shared Function GetText074() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668942), resourceCulture)
    End Function

    Friend Shared Function GetText075() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668905), resourceCulture)
    End Function

    Friend Shared Function GetText076() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237668887), resourceCulture)
    End Function

    Friend Shared Function GetImage001() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1237669363), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetImage002() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1237669358), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetText077() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669330), resourceCulture)
    End Function

    Friend Shared Function GetText078() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669318), resourceCulture)
    End Function

    Friend Shared Function GetImage003() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1237669299), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetText079() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669282), resourceCulture)
    End Function

    Friend Shared Function GetText080() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669267), resourceCulture)
    End Function

    Friend Shared Function GetText081() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669253), resourceCulture)
    End Function

    Friend Shared Function GetText082() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669219), resourceCulture)
    End Function

    Friend Shared Function GetText083() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237665997), resourceCulture)
    End Function

    Friend Shared Function GetText084() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669199), resourceCulture)
    End Function

    Friend Shared Function GetText085() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669155), resourceCulture)
    End Function

    Friend Shared Function GetText086() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669142), resourceCulture)
    End Function

    Friend Shared Function GetText087() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670654), resourceCulture)
    End Function

    Friend Shared Function GetText088() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670621), resourceCulture)
    End Function

    Friend Shared Function GetText089() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670591), resourceCulture)
    End Function

    Friend Shared Function GetText090() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670574), resourceCulture)
    End Function

    Friend Shared Function GetText091() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670548), resourceCulture)
    End Function

    Friend Shared Function GetText092() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670532), resourceCulture)
    End Function

    Friend Shared Function GetText093() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670504), resourceCulture)
    End Function

    Friend Shared Function GetText094() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670495), resourceCulture)
    End Function

    Friend Shared Function GetText095() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670464), resourceCulture)
    End Function

    Friend Shared Function GetText096() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670452), resourceCulture)
    End Function

    Friend Shared Function GetText097() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670436), resourceCulture)
    End Function

    Friend Shared Function GetText098() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670420), resourceCulture)
    End Function

    Friend Shared Function GetText099() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670909), resourceCulture)
    End Function

    Friend Shared Function GetText100() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670885), resourceCulture)
    End Function

    Friend Shared Function GetText101() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670863), resourceCulture)
    End Function

    Friend Shared Function GetText102() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670833), resourceCulture)
    End Function

    Friend Shared Function GetText103() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670810), resourceCulture)
    End Function

    Friend Shared Function GetText104() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670784), resourceCulture)
    End Function

    Friend Shared Function GetText105() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670775), resourceCulture)
    End Function

    Friend Shared Function GetText106() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670747), resourceCulture)
    End Function

    Friend Shared Function GetText107() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670734), resourceCulture)
    End Function

    Friend Shared Function GetText108() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670718), resourceCulture)
    End Function

    Friend Shared Function GetText109() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670690), resourceCulture)
    End Function

    Friend Shared Function GetText110() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670673), resourceCulture)
    End Function

    Friend Shared Function GetText111() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670657), resourceCulture)
    End Function

    Friend Shared Function GetText112() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670127), resourceCulture)
    End Function

    Friend Shared Function GetText113() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670109), resourceCulture)
    End Function

    Friend Shared Function GetText114() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670081), resourceCulture)
    End Function

    Friend Shared Function GetText115() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670071), resourceCulture)
    End Function

    Friend Shared Function GetText116() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670052), resourceCulture)
    End Function

    Friend Shared Function GetText117() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670025), resourceCulture)
    End Function

    Friend Shared Function GetText118() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670004), resourceCulture)
    End Function

    Friend Shared Function GetText119() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669980), resourceCulture)
    End Function

    Friend Shared Function GetText120() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669946), resourceCulture)
    End Function

    Friend Shared Function GetText121() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669932), resourceCulture)
    End Function

    Friend Shared Function GetText122() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669906), resourceCulture)
    End Function

    Friend Shared Function GetText123() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237669892), resourceCulture)
    End Function

    Friend Shared Function GetText124() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670377), resourceCulture)
    End Function

    Friend Shared Function GetText125() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670352), resourceCulture)
    End Function

    Friend Shared Function GetText126() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670341), resourceCulture)
    End Function

    Friend Shared Function GetText127() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670326), resourceCulture)
    End Function

    Friend Shared Function GetText128() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670304), resourceCulture)
    End Function

    Friend Shared Function GetImage004() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1237667652), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetText129() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670290), resourceCulture)
    End Function

    Friend Shared Function GetText130() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670279), resourceCulture)
    End Function

    Friend Shared Function GetText131() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670248), resourceCulture)
    End Function

    Friend Shared Function GetText132() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670230), resourceCulture)
    End Function

    Friend Shared Function GetText133() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670204), resourceCulture)
    End Function

    Friend Shared Function GetText134() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670171), resourceCulture)
    End Function

    Friend Shared Function GetText135() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670150), resourceCulture)
    End Function

    Friend Shared Function GetText136() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671656), resourceCulture)
    End Function

    Friend Shared Function GetText137() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671645), resourceCulture)
    End Function

    Friend Shared Function GetText138() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671621), resourceCulture)
    End Function

    Friend Shared Function GetText139() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671579), resourceCulture)
    End Function

    Friend Shared Function GetText140() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671559), resourceCulture)
    End Function

    Friend Shared Function GetText141() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671523), resourceCulture)
    End Function

    Friend Shared Function GetText142() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671511), resourceCulture)
    End Function

    Friend Shared Function GetText143() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671487), resourceCulture)
    End Function

    Friend Shared Function GetText144() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671451), resourceCulture)
    End Function

    Friend Shared Function GetText145() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671430), resourceCulture)
    End Function

    Friend Shared Function GetText146() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671916), resourceCulture)
    End Function

    Friend Shared Function GetText147() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671881), resourceCulture)
    End Function

    Friend Shared Function GetText148() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671870), resourceCulture)
    End Function

    Friend Shared Function GetText149() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671843), resourceCulture)
    End Function

    Friend Shared Function GetText150() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671830), resourceCulture)
    End Function

    Friend Shared Function GetText151() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671808), resourceCulture)
    End Function

    Friend Shared Function GetText152() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671791), resourceCulture)
    End Function

    Friend Shared Function GetText153() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671766), resourceCulture)
    End Function

    Friend Shared Function GetText154() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671721), resourceCulture)
    End Function

    Friend Shared Function GetText155() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671695), resourceCulture)
    End Function

    Friend Shared Function GetText156() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671148), resourceCulture)
    End Function

    Friend Shared Function GetText157() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671116), resourceCulture)
    End Function

    Friend Shared Function GetText158() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671091), resourceCulture)
    End Function

    Friend Shared Function GetText159() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671073), resourceCulture)
    End Function

    Friend Shared Function GetText160() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671063), resourceCulture)
    End Function

    Friend Shared Function GetText161() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671045), resourceCulture)
    End Function

    Friend Shared Function GetText162() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671017), resourceCulture)
    End Function

    Friend Shared Function GetImage005() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1237671008), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetText163() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671005), resourceCulture)
    End Function

    Friend Shared Function GetText164() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670982), resourceCulture)
    End Function

    Friend Shared Function GetText165() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670948), resourceCulture)
    End Function

    Friend Shared Function GetText166() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237670927), resourceCulture)
    End Function

    Friend Shared Function GetText167() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671414), resourceCulture)
    End Function

    Friend Shared Function GetText168() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671390), resourceCulture)
    End Function

    Friend Shared Function GetText169() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671363), resourceCulture)
    End Function

    Friend Shared Function GetText170() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671330), resourceCulture)
    End Function

    Friend Shared Function GetText171() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671307), resourceCulture)
    End Function

    Friend Shared Function GetText172() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671290), resourceCulture)
    End Function

    Friend Shared Function GetText173() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671278), resourceCulture)
    End Function

    Friend Shared Function GetText174() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671249), resourceCulture)
    End Function

    Friend Shared Function GetText175() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671236), resourceCulture)
    End Function

    Friend Shared Function GetText176() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671212), resourceCulture)
    End Function

    Friend Shared Function GetText177() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671188), resourceCulture)
    End Function

    Friend Shared Function GetText178() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671173), resourceCulture)
    End Function

    Friend Shared Function GetText179() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672692), resourceCulture)
    End Function

    Friend Shared Function GetText180() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672666), resourceCulture)
    End Function

    Friend Shared Function GetText181() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672649), resourceCulture)
    End Function

    Friend Shared Function GetText182() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672638), resourceCulture)
    End Function

    Friend Shared Function GetText183() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672613), resourceCulture)
    End Function

    Friend Shared Function GetText184() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672591), resourceCulture)
    End Function

    Friend Shared Function GetText185() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672565), resourceCulture)
    End Function

    Friend Shared Function GetText186() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672531), resourceCulture)
    End Function

    Friend Shared Function GetText187() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672506), resourceCulture)
    End Function

    Friend Shared Function GetText188() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672483), resourceCulture)
    End Function

    Friend Shared Function GetText189() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672470), resourceCulture)
    End Function

    Friend Shared Function GetText190() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672954), resourceCulture)
    End Function

    Friend Shared Function GetText191() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672936), resourceCulture)
    End Function

    Friend Shared Function GetText192() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672912), resourceCulture)
    End Function

    Friend Shared Function GetText193() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672886), resourceCulture)
    End Function

    Friend Shared Function GetText194() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672853), resourceCulture)
    End Function

    Friend Shared Function GetText195() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672814), resourceCulture)
    End Function

    Friend Shared Function GetText196() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672780), resourceCulture)
    End Function

    Friend Shared Function GetText197() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672738), resourceCulture)
    End Function

    Friend Shared Function GetText198() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672187), resourceCulture)
    End Function

    Friend Shared Function GetText199() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672166), resourceCulture)
    End Function

    Friend Shared Function GetText200() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672122), resourceCulture)
    End Function

    Friend Shared Function GetText201() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672090), resourceCulture)
    End Function

    Friend Shared Function GetText202() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672077), resourceCulture)
    End Function

    Friend Shared Function GetText203() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672050), resourceCulture)
    End Function

    Friend Shared Function GetText204() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672030), resourceCulture)
    End Function

    Friend Shared Function GetText205() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671995), resourceCulture)
    End Function

    Friend Shared Function GetText206() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671966), resourceCulture)
    End Function

    Friend Shared Function GetText207() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237671942), resourceCulture)
    End Function

    Friend Shared Function GetText208() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672428), resourceCulture)
    End Function

    Friend Shared Function GetText209() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672406), resourceCulture)
    End Function

    Friend Shared Function GetText210() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672368), resourceCulture)
    End Function

    Friend Shared Function GetText211() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672337), resourceCulture)
    End Function

    Friend Shared Function GetText212() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672324), resourceCulture)
    End Function

    Friend Shared Function GetText213() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672302), resourceCulture)
    End Function

    Friend Shared Function GetText214() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672278), resourceCulture)
    End Function

    Friend Shared Function GetText215() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672261), resourceCulture)
    End Function

    Friend Shared Function GetText216() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672239), resourceCulture)
    End Function

    Friend Shared Function GetText217() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672215), resourceCulture)
    End Function

    Friend Shared Function GetText218() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672198), resourceCulture)
    End Function

    Friend Shared Function GetText219() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673709), resourceCulture)
    End Function

    Friend Shared Function GetText220() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673689), resourceCulture)
    End Function

    Friend Shared Function GetText221() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673678), resourceCulture)
    End Function

    Friend Shared Function GetText222() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673663), resourceCulture)
    End Function

    Friend Shared Function GetText223() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673614), resourceCulture)
    End Function

    Friend Shared Function GetText224() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673599), resourceCulture)
    End Function

    Friend Shared Function GetText225() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673583), resourceCulture)
    End Function

    Friend Shared Function GetText226() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673545), resourceCulture)
    End Function

    Friend Shared Function GetText227() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673515), resourceCulture)
    End Function

    Friend Shared Function GetText228() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673501), resourceCulture)
    End Function

    Friend Shared Function GetText229() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673979), resourceCulture)
    End Function

    Friend Shared Function GetText230() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673965), resourceCulture)
    End Function

    Friend Shared Function GetText231() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673931), resourceCulture)
    End Function

    Friend Shared Function GetText232() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673917), resourceCulture)
    End Function

    Friend Shared Function GetText233() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673900), resourceCulture)
    End Function

    Friend Shared Function GetText234() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673879), resourceCulture)
    End Function

    Friend Shared Function GetText235() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673852), resourceCulture)
    End Function

    Friend Shared Function GetText236() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673826), resourceCulture)
    End Function

    Friend Shared Function GetText237() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673807), resourceCulture)
    End Function

    Friend Shared Function GetText238() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673782), resourceCulture)
    End Function

    Friend Shared Function GetText239() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673767), resourceCulture)
    End Function

    Friend Shared Function GetText240() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673745), resourceCulture)
    End Function

    Friend Shared Function GetText241() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673740), resourceCulture)
    End Function

    Friend Shared Function GetText242() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673206), resourceCulture)
    End Function

    Friend Shared Function GetText243() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673188), resourceCulture)
    End Function

    Friend Shared Function GetText244() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673165), resourceCulture)
    End Function

    Friend Shared Function GetText245() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673139), resourceCulture)
    End Function

    Friend Shared Function GetText246() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673105), resourceCulture)
    End Function

    Friend Shared Function GetText247() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673065), resourceCulture)
    End Function

    Friend Shared Function GetText248() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673061), resourceCulture)
    End Function

    Friend Shared Function GetText249() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673047), resourceCulture)
    End Function

    Friend Shared Function GetImage006() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1237673027), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetText250() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673011), resourceCulture)
    End Function

    Friend Shared Function GetText251() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237673005), resourceCulture)
    End Function

    Friend Shared Function GetText252() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672976), resourceCulture)
    End Function

    Friend Shared Function GetText253() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237672974), resourceCulture)
    End Function

End Class
