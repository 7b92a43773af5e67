/*
 * Four integer counters, all starting at 0, with a copy constructor.
 */
namespace Rendatix.MtConnect.Common
{
    public class cCMN_WorkCounter
    {
        public int Count;
        public int Current;
        public int Finsh;
        public int Notice;
        public cCMN_WorkCounter()
        {
            this.Count = 0;
            this.Current = 0;
            this.Finsh = 0;
            this.Notice = 0;
        }
        public cCMN_WorkCounter(cCMN_WorkCounter Prev)
        {
            this.Count = Prev.Count;
            this.Current = Prev.Current;
            this.Finsh = Prev.Finsh;
            this.Notice = Prev.Notice;
        }
    }
}
