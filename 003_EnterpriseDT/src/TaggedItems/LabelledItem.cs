namespace TaggedItems
{
	/// <summary>
	/// Pairs a label with an arbitrary tag object. ToString returns the label, so anything that
	/// shows items through ToString displays the label; a null label yields null.
	/// </summary>
	internal class LabelledItem
	{
        private string label;
		private object tag;

		public LabelledItem(string label,object tag)
		{
			this.label = label;
			this.tag = tag;
		}

		public LabelledItem(string label)
		{
			this.label = label;
			this.tag = null;
		}

		public LabelledItem()
		{
			this.label = null;
			this.tag = null;
		}

		public string GetLabel()
		{
			return this.label;
		}

		public void SetLabel(string l)
		{
			this.label = l;
		}


		public object GetTag()
		{
			return this.tag;
		}

		public void SetTag(object u)
		{
			this.tag = u;
		}

		public override string ToString()
		{
			return this.label;
		}

	}
}
