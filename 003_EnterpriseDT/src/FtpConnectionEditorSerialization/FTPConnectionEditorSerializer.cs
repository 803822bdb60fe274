namespace FtpConnectionEditorSerialization {
    using System;
    using System.CodeDom;
    using System.ComponentModel.Design.Serialization;
    using EnterpriseDT.Net.Ftp;
    using EnterpriseDT.Net.Ftp.Forms;
    using o9kKPT1InQGeaURTgQ2;
    using eamHqR1H6Q61X7DKMv3;

    /// <summary>
    /// FTP connection editor code serializer
    /// </summary>
    [System.Obsolete("This component is no longer supported.")]
    internal class FtpConnectionEditorSerializer : CodeDomSerializer {

        /// <summary>
        /// Deserialize the object
        /// </summary>
        /// <param name="manager">Serialization manager</param>
        /// <param name="codeObject">Expression of the object</param>
        /// <returns>The configuration object</returns>
        public override object Deserialize(IDesignerSerializationManager manager, object codeObject) {
            CodeDomSerializer baseClassSerializer;
            // The base type's serializer produces the standard statements, and this class only
            // appends to them.
            baseClassSerializer = (CodeDomSerializer)manager.GetSerializer(
                typeof(FTPConnectionEditor).BaseType, typeof(CodeDomSerializer));
            return baseClassSerializer.Deserialize(manager, codeObject);
        }


        /// <summary>
        /// Serialize the connection editor as code
        /// </summary>
        /// <param name="manager">Serialization manager</param>
        /// <param name="value">Connection editor as an object</param>
        /// <returns>The serialized code object</returns>
        public override object Serialize(IDesignerSerializationManager manager, object value) {
            CodeDomSerializer baseClassSerializer;
            baseClassSerializer = (CodeDomSerializer)manager.GetSerializer(
                typeof(FTPConnectionEditor).BaseType, typeof(CodeDomSerializer));
            object codeObject = baseClassSerializer.Serialize(manager, value);
            try {
                if (codeObject is CodeStatementCollection) {
                    CodeStatementCollection statements = (CodeStatementCollection)codeObject;

                    // Get right hand side for the local variable that has been declared to build 
                    // this FTP connection editor
                    CodeExpression cfced = SerializeCreationExpression(manager, value);

                    // declare a new FTPConnectionProperties instance - NB: must be before property references
                    CodePropertyReferenceExpression newPropProp
                        = new CodePropertyReferenceExpression(cfced, "Properties");
                    // This must precede the AddCategory and AddProperty calls, which all go
                    // through Properties. A fresh FTPConnectionProperties(false) replaces any
                    // existing instance, so only what is emitted below ends up in it.
                    statements.Add(new CodeAssignStatement(
                        newPropProp, 
                        new CodeObjectCreateExpression(typeof(FTPConnectionProperties), 
                        new CodePrimitiveExpression(false))));

                    // add the properties to be serialized
                    FTPConnectionProperties props = ((FTPConnectionEditor)value).Properties;
                    // A category is written if it is read-only or has at least one local property.
                    // The flag is seeded with IsReadOnly, so a read-only category is kept even
                    // with no local properties.
                    foreach (ConnectionCategory category in props.GetCategories()) {
                        // only create a new category if it contains local props
                        bool localPropsExist = category.IsReadOnly();
                        if (!localPropsExist) {
                            foreach (ConnectionProperty p in category.GetProperties()) {
                                if (p.IsLocal()) {
                                    localPropsExist = true;
                                    break;
                                }
                            }
                        }
                        
                        // any properties ? if not keep processing
                        if (!localPropsExist)
                            continue;
                        // add category
                        CodeExpression[] createCategoryParams = new CodeExpression[] {
                            new CodePrimitiveExpression(category.Name), 
                            new CodePrimitiveExpression(category.GetDesigner()), 
                            new CodePrimitiveExpression(category.IsReadOnly())
                        };

                        // The category has to be added before its properties, because AddProperty
                        // refers to it by Name.
                        statements.Add(new CodeMethodInvokeExpression(newPropProp, 
                            "AddCategory", createCategoryParams));

                        // add properties
                        foreach (ConnectionProperty p in category.GetProperties()) {
                            // Only local properties are written; the others are left out of the
                            // generated code.
                            if (p.IsLocal()) {
                                CodeExpression[] createPropParams = new CodeExpression[] {
                                    new CodePrimitiveExpression(category.Name), 
                                    new CodePrimitiveExpression(p.Name), 
                                    new CodePrimitiveExpression(p.GetDefaultValue()), 
                                    new CodePrimitiveExpression(p.GetAllowedValues()), 
                                    new CodePrimitiveExpression(p.IsLocal()), 
                                    new CodePrimitiveExpression(p.GetDescription())
                                };
                                statements.Add(new CodeMethodInvokeExpression(newPropProp, "AddProperty", createPropParams));
                            }
                        }
                    }
                }
            }
            catch (Exception ex) {
                // Errors are reported to the designer rather than thrown, so the base statements
                // are still returned.
                manager.ReportError(ex);
            }
            return codeObject;
        }

        /// <summary>
        /// Return the expression for the FTP conn editor object
        /// </summary>
        /// <param name="manager">Serializer manager</param>
        /// <param name="value">Editor as an object</param>
        /// <returns>Expression for the editor</returns>
        private CodeExpression SerializeCreationExpression(IDesignerSerializationManager manager, object value) {
            return GetExpression(manager, value);
        }
    }
}
