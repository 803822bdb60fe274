/*
 * Generates designer code for an FTPConnectionEditor component by first running the CodeDom
 * serializer registered for its base type, then appending statements that rebuild the component's
 * Properties object. Deserialize passes the code straight back to that same base serializer.
 * Serialize appends, in order, an assignment of a new FTPConnectionProperties(false) to the
 * target's Properties, then an AddCategory call for each category that needs output, each followed
 * by AddProperty calls for its qualifying items. Any exception while adding these is reported to
 * the manager rather than thrown, and the base output is returned either way.
 */
using System;
using System.CodeDom;
using System.ComponentModel.Design.Serialization;
using EnterpriseDT.Net.Ftp.Forms;
using yWwP97O6wHMGRp0Q62x;
using txLjdwO7HNoO6oJ3gki;

namespace FtpConnectionDesignerSerialization
{
    [Obsolete("This component is no longer supported.")]
    class FtpConnectionSerializer : CodeDomSerializer
    {
        public override Object Deserialize(IDesignerSerializationManager manager, Object codeObject)
        {
            // Looks up the serializer for FTPConnectionEditor's base type, so the standard
            // base-class code is produced; the cast assumes the manager returns one.
            CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(FTPConnectionEditor).BaseType, typeof(CodeDomSerializer));
            return baseSerializer.Deserialize(manager, codeObject);
        }

        public override Object Serialize(IDesignerSerializationManager manager, Object value)
        {
            CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(FTPConnectionEditor).BaseType, typeof(CodeDomSerializer));
            object codeObject = baseSerializer.Serialize(manager, value);
            try
            {
                // Extra statements are appended only when the base output is a statement
                // collection; any other result is returned unchanged.
                if (codeObject is CodeStatementCollection)
                {
                    CodeStatementCollection statements = (CodeStatementCollection)codeObject;
                    CodeExpression target = GetTargetExpression(manager, value);
                    CodePropertyReferenceExpression propertiesExpression = new CodePropertyReferenceExpression(target, "Properties");
                    CodeExpression[] ctorArgs = new CodeExpression[] { new CodePrimitiveExpression(false) };
                    // Emitted before any AddCategory or AddProperty call, so the generated code
                    // replaces Properties before filling it.
                    statements.Add(new CodeAssignStatement(propertiesExpression, new CodeObjectCreateExpression(typeof(FTPConnectionProperties), ctorArgs)));

                    // A value that is not an FTPConnectionEditor throws here and ends up in the
                    // catch below.
                    FTPConnectionProperties properties = ((FTPConnectionEditor)value).Properties;
                    foreach (PropertyCategory category in properties.GetCategories())
                    {
                        // A category is written if its own o86Dxl3vaC() is true, or else if any
                        // item's IErDHV7wgI() is true; the scan stops at the first such item.
                        bool needsOutput = category.o86Dxl3vaC();
                        if (!needsOutput)
                        {
                            foreach (PropertyItem item in category.GetItems())
                            {
                                if (item.IErDHV7wgI())
                                {
                                    needsOutput = true;
                                    break;
                                }
                            }
                        }

                        if (needsOutput)
                        {
                            CodeExpression[] categoryArgs = new CodeExpression[] { new CodePrimitiveExpression(category.Name), new CodePrimitiveExpression(category.GetDisplayName()), new CodePrimitiveExpression(category.o86Dxl3vaC()) };
                            statements.Add(new CodeMethodInvokeExpression(propertiesExpression, "AddCategory", categoryArgs));
                            foreach (PropertyItem item in category.GetItems())
                            {
                                // Only items passing IErDHV7wgI() get AddProperty, so a category
                                // written because of o86Dxl3vaC() alone yields just its
                                // AddCategory call.
                                if (item.IErDHV7wgI())
                                {
                                    CodeExpression[] propertyArgs = new CodeExpression[] { new CodePrimitiveExpression(category.Name), new CodePrimitiveExpression(item.Name), new CodePrimitiveExpression(item.hB6DEGI1pb()), new CodePrimitiveExpression(item.oxvDv6r0kq()), new CodePrimitiveExpression(item.IErDHV7wgI()), new CodePrimitiveExpression(item.o32DPmpZmo()) };
                                    statements.Add(new CodeMethodInvokeExpression(propertiesExpression, "AddProperty", propertyArgs));
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Statements added before the failure stay in the collection, so partial output is
                // still returned.
                manager.ReportError(exception);
            }
            return codeObject;
        }
        
        private CodeExpression GetTargetExpression(IDesignerSerializationManager manager, object value)
        {
            return base.GetExpression(manager, value);
        }
    }
}
