namespace SOLRADEX.RbcrCommon {
    /// <summary>
    ///   Класс ресурса со строгой типизацией для поиска локализованных строк и т.д.
    /// </summary>
    // Этот класс создан автоматически классом StronglyTypedResourceBuilder
    // с помощью такого средства, как ResGen или Visual Studio.
    // Чтобы добавить или удалить член, измените файл .ResX и снова запустите ResGen
    // с параметром /str или перестройте свой проект VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public partial class RbcrTxt {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal RbcrTxt() {
        }
        
        /// <summary>
        ///   Возврат кэшированного экземпляра ResourceManager, использованного этим классом.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("SOLRADEX.RbcrCommon.Resources.Strings.RbcrTxt", typeof(RbcrTxt).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Переопределяет свойство CurrentUICulture текущего потока для всех
        ///   поисков ресурсов с помощью этого класса ресурса со строгой типизацией.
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
        ///   Ищет локализованную строку, похожую на Ошибка!.
        /// </summary>
        internal static string Err {
            get {
                return ResourceManager.GetString("Err", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не найдена ссылка на AutoCAD!.
        /// </summary>
        internal static string ErrAcadNull {
            get {
                return ResourceManager.GetString("ErrAcadNull", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не найдена ссылка на Vallalio Rebar and Concrete!.
        /// </summary>
        internal static string ErrSolradexRnfNull {
            get {
                return ResourceManager.GetString("ErrSolradexRnfNull", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Неверные данные для редактирования..
        /// </summary>
        internal static string ErrBadEdData {
            get {
                return ResourceManager.GetString("ErrBadEdData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Неверные данные объекта..
        /// </summary>
        internal static string ErrBadObjectData {
            get {
                return ResourceManager.GetString("ErrBadObjectData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось вычислить данные..
        /// </summary>
        internal static string ErrCantCalculate {
            get {
                return ResourceManager.GetString("ErrCantCalculate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось создать объект..
        /// </summary>
        internal static string ErrCantCreate {
            get {
                return ResourceManager.GetString("ErrCantCreate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось создать объект Rebar and Concrete!.
        /// </summary>
        internal static string ErrCantCreateElement {
            get {
                return ResourceManager.GetString("ErrCantCreateElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось вычислить границы объекта..
        /// </summary>
        internal static string ErrCantGetBound {
            get {
                return ResourceManager.GetString("ErrCantGetBound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось инициализовать объект..
        /// </summary>
        internal static string ErrCantInit {
            get {
                return ResourceManager.GetString("ErrCantInit", resourceCulture);
            }
        }

        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось открыть файл..
        /// </summary>
        internal static string ErrCantOpen {
            get {
                return ResourceManager.GetString("ErrCantOpen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось выбрать объект..
        /// </summary>
        internal static string ErrCantSelect {
            get {
                return ResourceManager.GetString("ErrCantSelect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Деление на ноль..
        /// </summary>
        internal static string ErrDivisionByZero {
            get {
                return ResourceManager.GetString("ErrDivisionByZero", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Произведение матриц не определено..
        /// </summary>
        internal static string ErrMatrixCantProduct {
            get {
                return ResourceManager.GetString("ErrMatrixCantProduct", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Ссылка на объект не определена!.
        /// </summary>
        internal static string ErrObjectIsNull {
            get {
                return ResourceManager.GetString("ErrObjectIsNull", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Индекс за пределами диапазона..
        /// </summary>
        internal static string ErrOutOfRange {
            get {
                return ResourceManager.GetString("ErrOutOfRange", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не удалось определить настройки Vallalio Rebar and Concrete!.
        /// </summary>
        internal static string ErrPreferences {
            get {
                return ResourceManager.GetString("ErrPreferences", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Не найдена ссылка на Vallalio Rebar and Concrete!.
        /// </summary>
        internal static string ErrRcadNull {
            get {
                return ResourceManager.GetString("ErrRcadNull", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Ищет локализованную строку, похожую на Неверно использование. Используйте Vallalio Rebar and Concrete..
        /// </summary>
        internal static string ErrTemplateWrong {
            get {
                return ResourceManager.GetString("ErrTemplateWrong", resourceCulture);
            }
        }
    }
}
