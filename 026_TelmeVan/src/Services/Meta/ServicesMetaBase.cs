/*
 * Base for the meta objects: stores the IServicesMetaContext that subclasses reach through
 * Context, falling back to AppContext.One.Services.MetaContext when the constructor is given null,
 * and requires each subclass to supply a Caption.
 */
using System;

namespace TelmeVan.Services.Meta
{
    public abstract class ServicesMetaBase
    {
        #region Data

        private IServicesMetaContext _context;

        #endregion

        #region Ctors

        /// <param name="context">May be null. If so, the AppContext.One.Services.MetaContext
        /// object is used.</param>
        public ServicesMetaBase(IServicesMetaContext context)
        {
            if (null != context)
            {
                _context = context;
            }
            else
            {
                _context = AppContext.One.Services.MetaContext;
            }
        }
        #endregion

        #region Properties

        protected IServicesMetaContext Context
        {
            get { return _context; }
        }
        public abstract string Caption { get;}
        #endregion
    }
}
