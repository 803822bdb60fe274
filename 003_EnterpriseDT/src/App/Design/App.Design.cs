namespace App.Design {
    using System.Drawing.Design;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using fbaWhdSM755vWfGcE1;
    using VerbCollections;
    using ComponentVerbs;

    /// <summary>
    /// Component designer that supplies its own designer verbs.
    /// </summary>
    class VerbComponentDesigner : ComponentDesignerBase {
        /// <summary>
        /// Constructs the designer
        /// </summary>
        /// <param name="component">the associated component</param>
        internal VerbComponentDesigner(IComponent component) :
                base(component) {
        }

        /// <summary>
        /// Initialise the verbs
        /// </summary>
        /// <param name="component">the associated component</param>
        protected override VerbCollections.DesignerVerbCollection NewVerbs(IComponent component) {
            // The verb set comes entirely from ComponentVerb built for this component; nothing
            // else is added here.
            return new ComponentVerb (component);
        }
    }
}
