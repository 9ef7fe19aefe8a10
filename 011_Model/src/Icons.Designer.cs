/// <summary>
///   Класс ресурса со строгой типизацией для поиска локализованных строк и т.д.
/// </summary>
// Этот класс был автоматически создан средством "StronglyTypedResourceBuilder"
// класс с помощью такого средства, как ResGen или Visual Studio.
// Чтобы добавить или удалить член, измените файл .ResX и снова запустите ResGen
// с параметром /str или перестройте свой проект VS.
[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
internal sealed class Icons {
    
    private static global::System.Resources.ResourceManager resourceMan;
    
    private static global::System.Globalization.CultureInfo resourceCulture;
    
    /// <summary>
    ///   Возвращает закэшированный экземпляр ResourceManager, использованный этим классом.
    /// </summary>
    internal static global::System.Resources.ResourceManager GetResourceManager() {
        if (object.ReferenceEquals(resourceMan, null)) {
            global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("TsCompare.Toolbars", typeof(Icons).Assembly);
            resourceMan = temp;
        }
        return resourceMan;
    }
    
    /// <summary>
    ///   Возвращает культуру, используемую для подстановки ресурсов этим классом.
    /// </summary>
    internal static global::System.Globalization.CultureInfo GetResourceCulture() {
        return resourceCulture;
    }
    
    /// <summary>
    ///   Задает культуру, используемую для подстановки ресурсов этим классом.
    /// </summary>
    internal static void SetResourceCulture(global::System.Globalization.CultureInfo value) {
        resourceCulture = value;
    }
    
    internal static System.Drawing.Bitmap AddIcon() {
        object obj = GetResourceManager().GetObject("add", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap AjaxLoaderIcon() {
        object obj = GetResourceManager().GetObject("ajax_loader", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap CalendarMoveIcon() {
        object obj = GetResourceManager().GetObject("calendarmove", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap ClearFilterIcon() {
        object obj = GetResourceManager().GetObject("clearfilter", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap CloseIcon() {
        object obj = GetResourceManager().GetObject("close", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap CompareIcon() {
        object obj = GetResourceManager().GetObject("compare", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap CopyIcon() {
        object obj = GetResourceManager().GetObject("copy", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap DbCloseIcon() {
        object obj = GetResourceManager().GetObject("dbclose", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap DbConnectIcon() {
        object obj = GetResourceManager().GetObject("dbconnect", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap EditIcon() {
        object obj = GetResourceManager().GetObject("edit", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap FilterIcon() {
        object obj = GetResourceManager().GetObject("filter", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap FilterBySampleIcon() {
        object obj = GetResourceManager().GetObject("filterbysample", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap FilterEditIcon() {
        object obj = GetResourceManager().GetObject("filteredit", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap FilterFastIcon() {
        object obj = GetResourceManager().GetObject("filterfast", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap FilterGreenIcon() {
        object obj = GetResourceManager().GetObject("filtergreen", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap FilterRedIcon() {
        object obj = GetResourceManager().GetObject("filterred", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap HelpIcon() {
        object obj = GetResourceManager().GetObject("help", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap InfoIcon() {
        object obj = GetResourceManager().GetObject("info", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap OpenIcon() {
        object obj = GetResourceManager().GetObject("open", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap PlayIcon() {
        object obj = GetResourceManager().GetObject("play", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap PrintItemIcon() {
        object obj = GetResourceManager().GetObject("printitem", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap RefreshIcon() {
        object obj = GetResourceManager().GetObject("refresh", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap RemoveIcon() {
        object obj = GetResourceManager().GetObject("remove", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap SaveIcon() {
        object obj = GetResourceManager().GetObject("save", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap SaveAsIcon() {
        object obj = GetResourceManager().GetObject("saveas", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap SearchIcon() {
        object obj = GetResourceManager().GetObject("search", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap SettingsIcon() {
        object obj = GetResourceManager().GetObject("settings", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap StopActionIcon() {
        object obj = GetResourceManager().GetObject("stopaction", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap TextFieldRenameIcon() {
        object obj = GetResourceManager().GetObject("textfield_rename", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap ThruDocsIcon() {
        object obj = GetResourceManager().GetObject("thrudocs", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
    
    internal static System.Drawing.Bitmap TotalsIcon() {
        object obj = GetResourceManager().GetObject("totals", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
    }
}
