namespace NativeStructs {
    using System;
    using EnterpriseDT.Net.Ftp;
    using WinApiDataTypes;
    using EnterpriseDT.Util.Debug;

    /// <summary>
    /// Reads structures from native memory
    /// </summary>
    internal class StructMarshaller {

        /// <summary>
        /// Returns an instance of a structure class initialised with the specified
        /// bytes
        /// </summary>
        /// <param name="p">bytes</param>
        /// <param name="c">structure type</param>
        /// <returns>structure instance</returns>
        public static Object ReadStruct(System.IntPtr p, Type c) {
            // The structure type needs a public parameterless constructor.
            Object structure = (Object)Activator.CreateInstance(c);
            int offset = 0;
            // Each field offset is the running sum of earlier field sizes, with no alignment
            // padding: sizes 4, 2, 4 are read at offsets 0, 4, 6.
            System.Reflection.FieldInfo[] fields = c.GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance);
            for (int i = 0; i < fields.Length; ++i) {
                System.Reflection.FieldInfo fld = fields[i];
                WinApiDataType typeInfo = GetDataType(fld, c);
                fld.SetValue(structure, typeInfo.ReadValue(p, offset));
                offset += typeInfo.GetSize();
            }
            return structure;
        }

        private static WinApiDataType GetDataType(System.Reflection.FieldInfo fld, Type c) {
            Object[] attrs = fld.GetCustomAttributes(typeof(WinApiDataType), false);
            // Every public instance field must carry WinApiDataType; the first one without it
            // stops the read with the structure type's name. Only the first attribute is used.
            if (attrs == null || attrs.Length == 0) {
                throw new ApplicationException("Missing WinAPIDataType attribute for type: " + c.FullName);
            }
            return (WinApiDataType)attrs[0];
        }


    } // end of StructMarshaller
} // end of NativeStructs
