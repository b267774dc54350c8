/*
 * Tallies import outcomes as plain counters, either one result at a time or by folding in another
 * counter.
 */
namespace LotusManager
{
    public class ItemCounter
    {
        private int total;
        private int selected;
        private int succeeded;
        private int failed;
        private int skipped;

        public int Total
        {
            get { return total; }
            set { total = value; }
        }

        public int Seleted
        {
            get { return selected; }
            set { selected = value; }
        }

        public int Succeeded
        {
            get { return succeeded; }
            set { succeeded = value; }
        }

        public int Failed
        {
            get { return failed; }
            set { failed = value; }
        }

        public int Skipped
        {
            get { return skipped; }
            set { skipped = value; }
        }

        /// <summary>
        /// Success, Failure and Skipped each add one to their own count, any other result changes
        /// nothing, and Total and Seleted are left for callers to set.
        /// </summary>
        public void Update(ImportDocumentResult result)
        {
            switch (result)
            {
                case ImportDocumentResult.Success:
                    succeeded += 1;
                    break;
                case ImportDocumentResult.Failure:
                    failed += 1;
                    break;
                case ImportDocumentResult.Skipped:
                    Skipped += 1;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Adds only the succeeded, skipped and failed counts of the other counter, without merging
        /// its Total or Seleted, so a counter at 2 succeeded that takes in one at 3 ends at 5.
        /// </summary>
        public void Update(ItemCounter counter)
        {
            succeeded += counter.Succeeded;
            skipped += counter.Skipped;
            failed += counter.Failed;
        }
    }
}
