// Stand-in for the data items of the MTConnect adapter SDK (replacement written from the callers in
// 004_Rendatix: cAdapterControl and TimeSeries.cs). Called members only.
namespace MTConnect
{
    /// <summary>One named value the adapter publishes; ToString gives its "name|value" part of an SHDR line.</summary>
    public class DataItem
    {
        protected string mName;
        protected object mValue;
        protected bool mChanged;
        /// <summary>Set by items that must stand on a line of their own; the adapter puts every item on its own line.</summary>
        protected bool mNewLine;

        public DataItem(string name)
        {
            mName = name;
        }

        /// <summary>Marks the item changed when a different value is set.</summary>
        public object Value
        {
            get { return mValue; }
            set
            {
                if (!Equals(mValue, value))
                {
                    mValue = value;
                    mChanged = true;
                }
            }
        }

        internal bool Changed
        {
            get { return mChanged; }
            set { mChanged = value; }
        }

        public override string ToString()
        {
            return mName + "|" + mValue;
        }
    }

    public class Event : DataItem
    {
        public Event(string name) : base(name) { }
    }

    public class Sample : DataItem
    {
        public Sample(string name) : base(name) { }
    }

    public class Message : DataItem
    {
        public Message(string name) : base(name) { }
    }
}
