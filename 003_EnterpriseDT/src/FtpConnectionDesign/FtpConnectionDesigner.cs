/*
 * Supplies designer verbs, a default action and one action list for a component at design time.
 * Initialize builds both the verbs object and the action list collection, so Verbs, ActionLists
 * and DoDefaultAction depend on it having run first.
 */
using System.ComponentModel;
using System.ComponentModel.Design;

namespace FtpConnectionDesign
{
    internal class FtpConnectionDesigner : ComponentDesigner
    {
        private DesignerVerbs verbs;
        protected DesignerActionListCollection ActionListItems;

        public override void Initialize(global::System.ComponentModel.IComponent component)
        {
            base.Initialize(component);
            verbs = NewVerbs(component);
            ActionListItems = new global::System.ComponentModel.Design.DesignerActionListCollection();
            ActionListItems.Add((global::System.ComponentModel.Design.DesignerActionList)new global::EnterpriseDT.Net.Ftp.Design.ExFTPConnectionActionList(component, this));
        }

        /// <summary>
        /// Overridable factory called from Initialize, so a subclass can supply its own verbs
        /// object for the component.
        /// </summary>
        internal virtual DesignerVerbs NewVerbs(global::System.ComponentModel.IComponent component)
        {
            return new DesignerVerbs(component);
        }

        public override void DoDefaultAction()
        {
            verbs.yVJhLUqBSp1();
        }

        public override global::System.ComponentModel.Design.DesignerVerbCollection Verbs
        {
            get { return verbs.f8ahL2ij0yJ(); }
        }

        public override global::System.ComponentModel.Design.DesignerActionListCollection ActionLists
        {
            get { return ActionListItems; }
        }
    }
}
