using System;
using System.Linq;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Joins the progress of several parts of one operation into one figure, each part weighted by its share
    /// (e.g. the DTM containers of each FDT version's manager).
    /// </summary>
    internal sealed class ProgressEventAssembler
    {
        private readonly int[] weights;
        private readonly int[] progress;
        private readonly int total;

        public ProgressEventAssembler(int[] weights)
        {
            this.weights = weights ?? new int[0];
            progress = new int[this.weights.Length];
            total = this.weights.Sum();
        }

        public event ProgressEventHandler Progress;

        /// <summary>Takes the progress of part <paramref name="index"/> and reports the overall progress.</summary>
        public void OnProgress(int index, object sender, ProgressEventArgs args)
        {
            int overall;
            lock (progress)
            {
                progress[index] = args.Progress;
                overall = total == 0
                    ? progress.Sum() / Math.Max(progress.Length, 1)
                    : (int)(weights.Select((w, i) => (long)w * progress[i]).Sum() / total);
            }

            Progress?.Invoke(sender, new ProgressEventArgs(args.Type, overall, args.Message, args.Within));
        }
    }
}
