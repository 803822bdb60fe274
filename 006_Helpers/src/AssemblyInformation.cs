using System;
using System.Reflection;
using System.IO;

namespace Helpers
{
    public static class AssemblyInformation
    {
        public static class Attributes
        {
            public static string GetProduct()
            {
                // Uses the process's entry assembly, the one that started the program, rather than
                // the assembly this helper class lives in.
                return GetProduct(Assembly.GetEntryAssembly());
            }
            public static string GetProduct(Assembly assembly)
            {
                // Only element zero of the returned array is read, so any further product
                // attributes are ignored.
                var attribs = assembly.GetCustomAttributes(typeof(AssemblyProductAttribute), false);
                AssemblyProductAttribute attribute = null;
                if (attribs.Length > 0)
                {
                    attribute = attribs[0] as AssemblyProductAttribute;
                }
                // With no product attribute, attribute stays null and this line throws
                // NullReferenceException rather than returning null or an empty string.
                return attribute.Product;
            }
            public static string GetCopyright()
            {
                return GetCopyright(Assembly.GetEntryAssembly());
            }
            public static string GetCopyright(Assembly assembly)
            {
                var attribs = assembly.GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false);
                AssemblyCopyrightAttribute attribute = null;
                if (attribs.Length > 0)
                {
                    attribute = attribs[0] as AssemblyCopyrightAttribute;
                }
                return attribute.Copyright;
            }
            public static string GetDescription()
            {
                return GetDescription(Assembly.GetEntryAssembly());
            }
            public static string GetDescription(Assembly assembly)
            {
                var attribs = assembly.GetCustomAttributes(typeof(AssemblyDescriptionAttribute), false);
                AssemblyDescriptionAttribute attribute = null;
                if (attribs.Length > 0)
                {
                    attribute = attribs[0] as AssemblyDescriptionAttribute;
                }
                return attribute.Description;
            }
            public static string GetCompany()
            {
                return GetCompany(Assembly.GetEntryAssembly());
            }
            public static string GetCompany(Assembly assembly)
            {
                var attribs = assembly.GetCustomAttributes(typeof(AssemblyCompanyAttribute), false);
                AssemblyCompanyAttribute attribute = null;
                if (attribs.Length > 0)
                {
                    attribute = attribs[0] as AssemblyCompanyAttribute;
                }
                return attribute.Company;
            }
            public static string GetFileName()
            {
                return GetFileName(Assembly.GetEntryAssembly());
            }
            public static string GetFileName(Assembly assembly)
            {
                // Gives the path the assembly was loaded from, which GetFileInfo relies on.
                return assembly.Location;
            }
            public static FileInfo GetFileInfo()
            {
                return GetFileInfo(Assembly.GetEntryAssembly());
            }
            public static FileInfo GetFileInfo(Assembly assembly)
            {
                // Wraps the path from GetFileName so callers can read the size, timestamps or
                // directory of the assembly file.
                return new FileInfo(GetFileName(assembly));
            }
            public static string GetVersion()
            {
                return GetVersion(Assembly.GetEntryAssembly());
            }
            public static string GetVersion(Assembly assembly)
            {
                // Reads the version from the assembly name (the AssemblyVersion value, not the
                // file version) and formats it with ToString, for example 1.0.0.0.
                return assembly.GetName().Version.ToString();
            }
        }
    }
}
