/*
 * Generates designer code for an FTPConnectionEditor. The serializer registered for its base type
 * writes the usual statements, and then statements are appended that rebuild its Properties: one
 * assignment of a new FTPConnectionProperties, one AddCategory call per included category and one
 * AddProperty call per item whose Op73Yya5yj is true. Deserialize hands code straight to that same
 * base-type serializer. Errors while appending are passed to ReportError, and the base result is
 * still returned.
 */
using System;
using System.Windows.Forms;
using EnterpriseDT.Net.Ftp;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using EnterpriseDT.Net.Ftp.Forms;
using System.ComponentModel.Design;
using System.Drawing.Design;
namespace FtpConnectionEditorSerializers
{
    [Obsolete("This component is no longer supported.")]
    internal class FtpConnectionEditorSerializer : CodeDomSerializer
	{
		public override object Deserialize(IDesignerSerializationManager manager, object  codeObject)
		{
			// Reading code back uses the serializer registered for the editor's base type, the
			// same one Serialize starts from.
			return ((CodeDomSerializer)manager.GetSerializer(typeof(FTPConnectionEditor).BaseType, typeof(CodeDomSerializer))).Deserialize(manager, codeObject);
		}
		public override object Serialize(IDesignerSerializationManager manager, object  value)
		{
			object result = ((CodeDomSerializer)manager.GetSerializer(typeof(FTPConnectionEditor).BaseType, typeof(CodeDomSerializer))).Serialize(manager, value);
			try
			{
				// Only a statement collection can take extra statements; any other result is
				// returned exactly as the base serializer made it.
				if (result is CodeStatementCollection)
				{
					CodeStatementCollection statements = (CodeStatementCollection)result;
					CodePropertyReferenceExpression properties = new CodePropertyReferenceExpression(GetTargetExpression(manager, value), "Properties");
					CodeExpression[] createArguments = new CodeExpression[] {new CodePrimitiveExpression(false)};
					// The generated code first replaces Properties with new
					// FTPConnectionProperties(false), so the AddCategory and AddProperty calls
					// that follow build on that fresh object.
					statements.Add(new CodeAssignStatement(properties, new CodeObjectCreateExpression(typeof(FTPConnectionProperties), createArguments)));
					foreach (ConnectionPropertyCategory category in ((FTPConnectionEditor)value).Properties.GetCategories())
					{
						// A category is written if its own RjFSeuKnPA is true or if at least one
						// item has Op73Yya5yj true; for example, a category with a false flag and
						// items false, true is still written.
						bool include = category.RjFSeuKnPA();
						if (!include)
						{
							foreach (ConnectionPropertyItem item in category.GetItems())
							{
								if (item.Op73Yya5yj())
								{
									include = true;
									break;
								}
							}
						}
						if (include)
						{
							CodeExpression[] categoryArguments = new CodeExpression[3];
							categoryArguments[0] = new CodePrimitiveExpression(category.Name);
							categoryArguments[1] = new CodePrimitiveExpression(category.GetDisplayName());
							categoryArguments[2] = new CodePrimitiveExpression(category.RjFSeuKnPA());
							statements.Add(new CodeMethodInvokeExpression(properties, "AddCategory", categoryArguments));
							foreach (ConnectionPropertyItem property in category.GetItems())
							{
								// Only items with Op73Yya5yj true get an AddProperty call, so the
								// fifth argument in the generated code is always true.
								if (property.Op73Yya5yj())
								{
									CodeExpression[] propertyArguments = new CodeExpression[6];
									propertyArguments[0] = new CodePrimitiveExpression(category.Name);
									propertyArguments[1] = new CodePrimitiveExpression(property.Name);
									propertyArguments[2] = new CodePrimitiveExpression(property.xV93mIwxAc());
									propertyArguments[3] = new CodePrimitiveExpression(property.Rar3JOmyuw());
									propertyArguments[4] = new CodePrimitiveExpression(property.Op73Yya5yj());
									propertyArguments[5] = new CodePrimitiveExpression(property.iSo39QlXGf());
									statements.Add(new CodeMethodInvokeExpression(properties, "AddProperty", propertyArguments));
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				manager.ReportError(ex);
			}
			return result;
		}
		private CodeExpression GetTargetExpression(IDesignerSerializationManager  manager, object  value)
		{
			return this.GetExpression(manager, value);
		}
	}
}
