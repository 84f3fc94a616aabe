// Host stand-in: the CAD host's runtime (command and LISP attributes, the extension-application interface,
// run-time classes and the host's exception).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace Autodesk.AutoCAD.Runtime
{
    [Flags]
    public enum CommandFlags
    {
        Modal = 0,
        Transparent = 1,
        UsePickSet = 2,
        Redraw = 4,
        NoPaperSpace = 8,
        NoTileMode = 16,
        Session = 0x200000,
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
        public CommandMethodAttribute(string globalName, CommandFlags flags) { GlobalName = globalName; Flags = flags; }
        public CommandMethodAttribute(string groupName, string globalName, CommandFlags flags) { GroupName = groupName; GlobalName = globalName; Flags = flags; }
        /// <summary>
        /// The localizedNameId argument is dropped here and no property keeps it, unlike the host's
        /// attribute, which exposes it as LocalizedNameId.
        /// </summary>
        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags) { GroupName = groupName; GlobalName = globalName; Flags = flags; }
        public string GlobalName { get; }
        public string GroupName { get; }
        public CommandFlags Flags { get; }
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class LispFunctionAttribute : Attribute
    {
        public LispFunctionAttribute(string globalName) { GlobalName = globalName; }
        public string GlobalName { get; }
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class JavaScriptCallbackAttribute : Attribute
    {
        public JavaScriptCallbackAttribute(string name) { Name = name; }
        public string Name { get; }
    }

    [AttributeUsage(AttributeTargets.Assembly)]
    public sealed class ExtensionApplicationAttribute : Attribute
    {
        public ExtensionApplicationAttribute(Type type) { Type = type; }
        public Type Type { get; }
    }

    public partial interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }

    public enum ErrorStatus
    {
        OK = 0,
        NotApplicable = 3,
        InvalidInput = 4,
        KeyNotFound = 11,
        DuplicateKey = 12,
        InvalidKey = 13,
        NullObjectId = 19,
        WasErased = 84,
        NotOpenForWrite = 80,
        InvalidIndex = 67,
        FileNotFound = 106,
        BadDxfSequence = 175,
        NotInDatabase = 151,
        InvalidDwgVersion = 142,
    }

    public partial class Exception : System.Exception
    {
        public Exception() : this(ErrorStatus.NotApplicable) { }
        public Exception(ErrorStatus status) : base(status.ToString()) { ErrorStatus = status; }
        public Exception(ErrorStatus status, string message) : base(message) { ErrorStatus = status; }
        public ErrorStatus ErrorStatus { get; }
    }

    public partial class DisposableWrapper : IDisposable
    {
        public bool IsDisposed { get; protected set; }
        /// <summary>
        /// Dispose only sets the flag in this stub and releases nothing, while the host's
        /// DisposableWrapper frees the native object it wraps.
        /// </summary>
        public virtual void Dispose() { IsDisposed = true; }
        public static bool operator ==(DisposableWrapper a, DisposableWrapper b) => ReferenceEquals(a, b);
        public static bool operator !=(DisposableWrapper a, DisposableWrapper b) => !ReferenceEquals(a, b);
        public override bool Equals(object o) => ReferenceEquals(this, o);
        public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
    }

    /// <summary>Distances and angles as text.</summary>
    public static partial class Converter
    {
        /// <summary>A distance in the given format; only the decimal format with a precision is provided.</summary>
        public static string DistanceToString(double value, Autodesk.AutoCAD.DatabaseServices.DistanceUnitFormat format, int precision) =>
            value.ToString("F" + Math.Max(0, precision), System.Globalization.CultureInfo.InvariantCulture);
    }

    /// <summary>
    /// A section of the user's profile. The stand-in's profile lives in the registry under
    /// HKEY_CURRENT_USER\Software\HostStandIn\Profile; a property the profile does not set takes the
    /// stand-in's default (Preferences\AeccUiNetwork100\SharedContentPath: the SharedContent folder
    /// beside the stand-in).
    /// </summary>
    public partial interface IConfigurationSection : IDisposable
    {
    }

    internal sealed class RegistryConfigurationSection : IConfigurationSection
    {
        private readonly string path;
        internal RegistryConfigurationSection(string keyPath) { path = keyPath; }
        private static readonly Dictionary<string, object> defaults = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            [@"Preferences\AeccUiNetwork100\SharedContentPath"] = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(typeof(RegistryConfigurationSection).Assembly.Location), "SharedContent"),
        };
        private string Relative => path.Length > Root.Length ? path.Substring(Root.Length + 1) : "";
        internal const string Root = @"Software\HostStandIn\Profile";
        public bool ContainsSubsection(string name)
        {
            using (var k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(path + "\\" + name)) if (k != null) return true;
            var prefix = (Relative.Length > 0 ? Relative + "\\" : "") + name + "\\";
            return defaults.Keys.Any(d => d.StartsWith(prefix, StringComparison.OrdinalIgnoreCase));
        }
        public IConfigurationSection OpenSubsection(string name) => new RegistryConfigurationSection(path + "\\" + name);
        public object ReadProperty(string name, object defaultValue)
        {
            using (var k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(path))
            {
                var v = k?.GetValue(name);
                if (v != null) return v;
            }
            return defaults.TryGetValue((Relative.Length > 0 ? Relative + "\\" : "") + name, out var d) ? d : defaultValue;
        }
        public void Dispose() { }
    }

    public partial class UserConfigurationManager
    {
        public IConfigurationSection OpenCurrentProfile() => new RegistryConfigurationSection(RegistryConfigurationSection.Root);
    }

    public partial class RXObject : DisposableWrapper
    {
        public static RXClass GetClass(Type type) => RXClass.GetClass(type);
        public RXClass GetRXClass() => RXClass.GetClass(GetType());
    }

    /// <summary>
    /// A run-time class: its name and DXF name are those the callers compare against, declared on each
    /// stand-in class with [RXName]; a class without one takes "AcDb" + its type name.
    /// </summary>
    public partial class RXClass : RXObject
    {
        private static readonly Dictionary<Type, RXClass> cache = new Dictionary<Type, RXClass>();
        private RXClass(Type t)
        {
            Type = t;
            var a = t.GetCustomAttribute<RXNameAttribute>(false);
            Name = a?.Name ?? "AcDb" + t.Name;
            DxfName = a?.DxfName ?? t.Name.ToUpperInvariant();
        }
        public Type Type { get; }
        public string Name { get; }
        public string DxfName { get; }
        /// <summary>
        /// Every class reports this same application name in the stub; in the host, the name comes
        /// from the module that registered the class.
        /// </summary>
        public string AppName => "ObjectDBX Classes";
        public RXClass MyParent => Type.BaseType == null || Type.BaseType == typeof(object) ? null : GetClass(Type.BaseType);
        public static RXClass GetClass(Type t)
        {
            lock (cache) { if (!cache.TryGetValue(t, out var c)) cache[t] = c = new RXClass(t); return c; }
        }
        public bool IsDerivedFrom(RXClass other) => other != null && other.Type.IsAssignableFrom(Type);
        public override string ToString() => Name;
        internal static IEnumerable<RXClass> All()
        {
            foreach (var t in typeof(RXClass).Assembly.GetTypes())
                if (typeof(Autodesk.AutoCAD.DatabaseServices.DBObject).IsAssignableFrom(t)) yield return GetClass(t);
        }
    }

    /// <summary>Stand-in only: the run-time class name and DXF name of a stand-in class.</summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public sealed class RXNameAttribute : Attribute
    {
        public RXNameAttribute(string name, string dxfName) { Name = name; DxfName = dxfName; }
        public string Name { get; }
        public string DxfName { get; }
    }

    public partial class SystemObjects
    {
        /// <summary>The run-time class dictionary: indexed by class name, Nothing for an unknown name.</summary>
        public static ClassDictionaryView ClassDictionary { get; } = new ClassDictionaryView();
    }

    public sealed class ClassDictionaryView
    {
        public object this[string name] => RXClass.All().FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Contains(string name) => this[name] != null;
    }

    public enum LispDataType
    {
        Double = 5001,
        Int16 = 5003,
        Text = 5005,
        ObjectId = 5006,
        PointList = 5007,
        Point3d = 5009,
        ListBegin = 5016,
        ListEnd = 5017,
        Nil = 5019,
        T_atom = 5021,
    }
}
