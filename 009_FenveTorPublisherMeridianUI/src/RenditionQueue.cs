/*
 * COM implementation of the rendition queue interfaces. Single-document calls add to the stored
 * batch through Utils.AddDocumentToQueue. BeginBatch builds a batch from settings, records the
 * commit size and saves it. CommitBatch loads that batch and submits it, and RollbackBatch loads
 * it and resets it. The expected order is BeginBatch, then the update calls, then CommitBatch or
 * RollbackBatch; commit and rollback do nothing when no batch is stored under the key.
 */
namespace FenveTor.Publisher.MeridianUI {
    #region using directives

    using System.Runtime.InteropServices;

    using FenveTor.InnoCielo.Interop.AMAutoSO;
    using FenveTor.InnoCielo.Interop.AMEdmUI;
    using FenveTor.InnoCielo.Interop.AMUI;
    using FenveTor.InnoCielo.Meridian;
    #endregion using directives

    [
        Guid("C6BCB328-3E13-48D0-8082-1E2AFBEDCDCC"),
        ClassInterface(ClassInterfaceType.None),
        ProgId("BCPublisher.RenditionQueue")
    ]
    [ComVisible(true)]
    public class RenditionQueue : _IRenditionQueue3, IRenditionQueue2, IRenditionQueue
    {

        #region IRenditionQueue2 Ref Impl

        /// <summary>
        /// The same key as IXTEZAUpdateContent, so rendition and update jobs share one stored
        /// batch.
        /// </summary>
        private const string BatchDataName = "BCPublisher.BatchRenditionQueue";
        #region IRenditionQueue
        /// <summary>
        /// Passes null options; UpdateRenditionEx is the overload that forwards a caller's options
        /// string.
        /// </summary>
        public void UpdateRendition(object document, object services) {
                Utils.AddDocumentToQueue(document, services, BatchDataName, JobType.Rendition, null);
        }
        #endregion IRenditionQueue

        #region IRenditionQueue2

        public void BeginBatch(object services, int commitSize)
        {
            using (var tracer = new ComTracer()) {
                // The services object is wrapped with the tracer, and the wrapper is used only
                // until the using block disposes the tracer.
                var safeServices = (DAMServiceProvider)ComInterceptor.GetWrapper(services, typeof(DAMServiceProvider), tracer);
                var batch = Utils.CreateRenditionBatchFromSettings(safeServices, BatchDataName, JobType.Rendition);
                // The value is stored as given, with no range check.
                batch.CommitSize = commitSize;
                batch.Save(safeServices);
            }
        }

        public void CommitBatch(object services)
        {
            using (var tracer = new ComTracer())
            {
                var safeServices = (DAMServiceProvider)ComInterceptor.GetWrapper(services, typeof(DAMServiceProvider), tracer);
                // Load is called without throwIfNotSupported, so a missing batch service and an
                // empty slot both give null and end the call quietly.
                var batch = Batch.Load(safeServices, BatchDataName);
                if (batch == null)
                {
                    return;
                }
                Utils.SubmitBatch(safeServices, batch);
            }
        }

        public void RollbackBatch(object services)
        {
            using (var tracer = new ComTracer())
            {
                var safeServices = (DAMServiceProvider)ComInterceptor.GetWrapper(services, typeof(DAMServiceProvider), tracer);
                var batch = Batch.Load(safeServices, BatchDataName);
                if (batch == null)
                {
                    return;
                }
                // Reset stores null under the batch name, so a later CommitBatch finds nothing to
                // submit.
                batch.Reset(safeServices);
            }
        }

        public void UpdateRenditionEx(object document, object services, string options)
        {
            Utils.AddDocumentToQueue(document, services, BatchDataName, JobType.Rendition, options);
        }

        #endregion IRenditionQueue2
        #endregion IRenditionQueue2 Ref Impl

    }
}
