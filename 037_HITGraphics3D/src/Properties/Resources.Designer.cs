namespace HIT.Graphics3D.Properties {
    /// <summary>
    ///   ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("HIT.Graphics3D.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースの現在のスレッドの CurrentUICulture
        ///   プロパティをオーバーライドします。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Eta (m) に類似してについて (6, 12, 21, 35, 40, 56, 69, 82.5, 100) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string EtaM {
            get {
                return ResourceManager.GetString("EtaM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Eta (v) に類似してについて (9.5, 18, 30, 42, 47, 63, 86, 105, 135.5) のローカライズされた文字列を検索します。
        /// </summary>
        internal static string EtaV {
            get {
                return ResourceManager.GetString("EtaV", resourceCulture);
            }
        }
        
        /// <summary>
        ///   高さ に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string Height {
            get {
                return ResourceManager.GetString("Height", resourceCulture);
            }
        }
        
        /// <summary>
        ///   部位番号 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string HitElementNumber {
            get {
                return ResourceManager.GetString("HitElementNumber", resourceCulture);
            }
        }

        /// <summary>
        ///   施工区画 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string LayingSection {
            get {
                return ResourceManager.GetString("LayingSection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   長さ に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string Length {
            get {
                return ResourceManager.GetString("Length", resourceCulture);
            }
        }
        
        /// <summary>
        ///   荷重範囲 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string LoadRange {
            get {
                return ResourceManager.GetString("LoadRange", resourceCulture);
            }
        }
        
        /// <summary>
        ///   主材料 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string MainType {
            get {
                return ResourceManager.GetString("MainType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   荷重範囲高さ [m] に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string Resources_de {
            get {
                return ResourceManager.GetString("Resources_de", resourceCulture);
            }
        }
        
        /// <summary>
        ///   SL段面寸法 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string ShearForceSpecification {
            get {
                return ResourceManager.GetString("ShearForceSpecification", resourceCulture);
            }
        }
        
        /// <summary>
        ///   副材料 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string SubType {
            get {
                return ResourceManager.GetString("SubType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   透過度 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string Transparency {
            get {
                return ResourceManager.GetString("Transparency", resourceCulture);
            }
        }
        
        /// <summary>
        ///   表示 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string ViewMode {
            get {
                return ResourceManager.GetString("ViewMode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   幅 に類似したローカライズされた文字列を検索します。
        /// </summary>
        internal static string Width {
            get {
                return ResourceManager.GetString("Width", resourceCulture);
            }
        }
    }
}
