/*
 * COM entry points for three document update jobs. Each call adds the given document to the stored
 * batch through Utils.AddDocumentToQueue, using the shared batch key and the matching JobType and
 * passing no options string.
 */
namespace FenveTor.Publisher.MeridianUI {
    #region using directives

    using System.Runtime.InteropServices;

    using FenveTor.Publisher.MeridianAPI;

    #endregion using directives

    [
        Guid("184D3D5E-451D-444D-AE5E-2ED9D7F476B0"),
        ClassInterface(ClassInterfaceType.None),
        ProgId("BCPublisher.UpdateContentQueue")
    ]
    [ComVisible(true)]
    public class IXTEZAUpdateContent : IBSECUpdateContentQueue {
        #region IRenditionQueue2 Ref Impl

        /// <summary>
        /// Key under which the batch XML is stored; it has the same value as
        /// RenditionQueue.BatchDataName.
        /// </summary>
        private const string BatchDataName = "BCPublisher.BatchRenditionQueue";
        #region IRenditionQueue
        public void UpdateTBToDocument(object document, object services) {
            ProcessDocument(document, services, JobType.UpdateTBToDoc);
        }

        public void UpdateTBFromDocument(object document, object services) {
            ProcessDocument(document, services, JobType.UpdateTBFromDoc);
        }

        public void UpdateReferences(object document, object services) {
            ProcessDocument(document, services, JobType.UpdateRefs);
        }

        private void ProcessDocument(object document, object services, JobType eType) {
            Utils.AddDocumentToQueue(document, services, BatchDataName, eType, null);
        }
        #endregion IRenditionQueue

        #endregion IRenditionQueue2 Ref Impl
    }
}
