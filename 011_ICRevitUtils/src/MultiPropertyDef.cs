/*
 * Holds one property definition (application name, table name, display name, update direction,
 * order and hidden flag), created either with defaults through the constructor or with every value
 * at once through CreateInstance.
 */
#region Using directives


#endregion

namespace ICRevitUtils
{
    public class MultiPropertyDef
    {
        #region Constructor

        /// <summary>
        /// The three name properties stay null here, so callers must set them after construction.
        /// </summary>
        public MultiPropertyDef()
        {
            this.UpdateDir = FenveTor.InnoCielo.Interop.BCPropStorage.bcpsPropertyDirection.bcpsLinkVersionAndThumbnailToWorkpathOnly;
            this.Order = -1;
            this.Hidden = false;
        }

        #endregion

        #region Propriedades

        public string AppName { get; set; }

        public string TblName { get; set; }
        
        public string DispName { get; set; }

        public FenveTor.InnoCielo.Interop.BCPropStorage.bcpsPropertyDirection UpdateDir { get; set; }

        public int Order { get; set; }

        public bool Hidden { get; set; }

        #endregion
  
        #region Métodos Públicos

        /// <summary>
        /// The order and hidden defaults match the constructor's defaults (-1 and false), but the
        /// update direction must always be passed.
        /// </summary>
        public static MultiPropertyDef CreateInstance(string appName, string tblName, string dspName, FenveTor.InnoCielo.Interop.BCPropStorage.bcpsPropertyDirection updateDir, int order = -1, bool hidden = false)
        {
            return new MultiPropertyDef()
            {
                AppName = appName,
                TblName = tblName,
                DispName = dspName,
                UpdateDir = updateDir,            
                Order = order,
                Hidden = hidden,
            };
        }
        #endregion

    }
}
