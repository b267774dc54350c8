/*
 * One entry in Batch.Documents, pairing a queued document with an optional target id; its public
 * settable properties let XmlSerializer round-trip it inside the stored batch XML.
 */
namespace FenveTor.Publisher.MeridianUI {
    #region using directives

    using System;
    using System.Xml.Serialization;

    using FenveTor.EnterpriseService.Contracts.DataContracts.Publishing;
    using FenveTor.InnoCielo.Interop.AMAutoSO;
    using FenveTor.InnoCielo.Interop.AMUI;
    using FenveTor.InnoCielo.Meridian;
    using FenveTor.InnoCielo.Meridian.Client;

    using BCPublisher = FenveTor.EnterpriseService.Contracts;
    #endregion using directives

    [Serializable]
    public class BatchDocument {

        #region Properties

        public QueueDocument Document { get; set; }

        public uint? TargetId { get; set; }

        #endregion Properties
    }
}
