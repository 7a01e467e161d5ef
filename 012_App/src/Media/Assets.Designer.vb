Option Strict On
Option Explicit On


Imports App
Namespace Global.Media
'''<summary>
'''  ローカライズされた文字列を検索するための、型指定されたリソース クラスなどです。
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module Assets

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  この型で使用されているキャッシュされた ResourceManager インスタンスを返します。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property Manager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("起動時刻管理21年03月34日.Resources", GetType(Assets).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Bitmap 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property MinimizeStyleImage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = Manager.GetObject("WinStyle最小", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Bitmap 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property NormalStyleImage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = Manager.GetObject("WinStyle通常", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.IO.UnmanagedMemoryStream 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property WhistleSound() As System.IO.UnmanagedMemoryStream
        Get
            Return Manager.GetStream("ぴゅう音", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  System.IO.UnmanagedMemoryStream 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property BoingSound() As System.IO.UnmanagedMemoryStream
        Get
            Return Manager.GetStream("ぴょん音", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Bitmap 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property FolderImage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = Manager.GetObject("フォルダ画像", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  System.Drawing.Icon 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property FinalIcon48() As System.Drawing.Icon
        Get
            Dim obj As Object = Manager.GetObject("最終48", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Bitmap 型のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property UntitledImage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = Manager.GetObject("無題", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property
End Module
End Namespace
