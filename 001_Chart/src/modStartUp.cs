using System;

namespace Chart
{
    internal static class modStartUp
    {
        /// <summary>One bar of the chart: its start time, prices and the volume traded in it.</summary>
        public struct BarData
        {
            public DateTime BarDate;
            public double Open;
            public double High;
            public double Low;
            public double Close;
            public double Volume;
        }

        /// <summary>A news headline marked on the chart at its time.</summary>
        public struct NewsItem
        {
            public DateTime NewsDate;
            public string Headline;
        }
    }
}
