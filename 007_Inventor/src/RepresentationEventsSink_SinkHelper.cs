/*
 * Forwards a fixed set of representation-related COM event callbacks to .NET delegates, with one
 * delegate field per callback. Each callback method checks its own delegate field. When the field
 * is set, the method invokes it with the same arguments. When it is null, the call returns and
 * handlingCode keeps the value the caller passed in. All fields are public and start null, so
 * whoever creates the helper assigns the delegate and the cookie afterwards, the same way
 * StyleEventsSink_EventProvider fills its own helpers. No locking is done here; each field is read
 * as it stands when the callback arrives.
 */
using System.Runtime.InteropServices;

namespace Inventor
{
    /// <summary>
    /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM callers
    /// reach the helper only through the interface it implements. FHidden marks the type as hidden
    /// in the type library.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class RepresentationEventsSink_SinkHelper : RepresentationEventsSink
    {
        /// <summary>
        /// A callback method fires only its own field, so a helper wired with just
        /// m_OnDeleteDelegate quietly ignores the other eight callbacks.
        /// </summary>
        public RepresentationEventsSink_OnDeleteEventHandler m_OnDeleteDelegate;

        public RepresentationEventsSink_OnNewDesignViewRepresentationEventHandler m_OnNewDesignViewRepresentationDelegate;

        public RepresentationEventsSink_OnActivateDesignViewRepresentationEventHandler m_OnActivateDesignViewRepresentationDelegate;

        public RepresentationEventsSink_OnNewDesignViewEventHandler m_OnNewDesignViewDelegate;

        public RepresentationEventsSink_OnActivateDesignViewEventHandler m_OnActivateDesignViewDelegate;

        public RepresentationEventsSink_OnNewPositionalRepresentationEventHandler m_OnNewPositionalRepresentationDelegate;

        public RepresentationEventsSink_OnActivatePositionalRepresentationEventHandler m_OnActivatePositionalRepresentationDelegate;

        public RepresentationEventsSink_OnNewLevelOfDetailRepresentationEventHandler m_OnNewLevelOfDetailRepresentationDelegate;

        public RepresentationEventsSink_OnActivateLevelOfDetailRepresentationEventHandler m_OnActivateLevelOfDetailRepresentationDelegate;

        /// <summary>
        /// Holds the cookie returned by the connection point's Advise call that registered this
        /// helper. It stays 0 until the creator stores that value, and Unadvise needs the same
        /// cookie to disconnect the helper.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Every callback below repeats this null-check-then-invoke shape, differing only in the
        /// delegate field it reads and the parameter types it passes on.
        /// </summary>
        public void OnDelete(_Document document, object objectIdentifier, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnDeleteDelegate != null)
            {
                // handlingCode arrives by ref and is passed on as out, so the delegate must assign
                // it, and whatever it writes goes straight back to the COM caller.
                m_OnDeleteDelegate(document, objectIdentifier, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        /// <summary>
        /// Takes an _AssemblyDocument, while OnNewDesignView and OnActivateDesignView below take a
        /// plain _Document with the same DesignViewRepresentation argument.
        /// </summary>
        public void OnNewDesignViewRepresentation(_AssemblyDocument assemblyDocument, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnNewDesignViewRepresentationDelegate != null)
            {
                m_OnNewDesignViewRepresentationDelegate(assemblyDocument, designViewRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        public void OnActivateDesignViewRepresentation(_AssemblyDocument assemblyDocument, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnActivateDesignViewRepresentationDelegate != null)
            {
                m_OnActivateDesignViewRepresentationDelegate(assemblyDocument, designViewRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        public void OnNewDesignView(_Document document, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnNewDesignViewDelegate != null)
            {
                m_OnNewDesignViewDelegate(document, designViewRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        public void OnActivateDesignView(_Document document, DesignViewRepresentation designViewRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnActivateDesignViewDelegate != null)
            {
                m_OnActivateDesignViewDelegate(document, designViewRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        /// <summary>
        /// The positional representation pair also takes an _AssemblyDocument, like the design view
        /// representation pair above.
        /// </summary>
        public void OnNewPositionalRepresentation(_AssemblyDocument assemblyDocument, PositionalRepresentation positionalRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnNewPositionalRepresentationDelegate != null)
            {
                m_OnNewPositionalRepresentationDelegate(assemblyDocument, positionalRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        public void OnActivatePositionalRepresentation(_AssemblyDocument assemblyDocument, PositionalRepresentation positionalRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnActivatePositionalRepresentationDelegate != null)
            {
                m_OnActivatePositionalRepresentationDelegate(assemblyDocument, positionalRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        /// <summary>
        /// The level of detail pair takes a plain _Document.
        /// </summary>
        public void OnNewLevelOfDetailRepresentation(_Document document, LevelOfDetailRepresentation levelOfDetailRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnNewLevelOfDetailRepresentationDelegate != null)
            {
                m_OnNewLevelOfDetailRepresentationDelegate(document, levelOfDetailRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        public void OnActivateLevelOfDetailRepresentation(_Document document, LevelOfDetailRepresentation levelOfDetailRepresentation, EventTimingEnum beforeOrAfter, NameValueMap context, ref HandlingCodeEnum handlingCode)
        {
            if (m_OnActivateLevelOfDetailRepresentationDelegate != null)
            {
                m_OnActivateLevelOfDetailRepresentationDelegate(document, levelOfDetailRepresentation, beforeOrAfter, context, out handlingCode);
            }
            else
            {
                // Do nothing.
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly can create helpers. The body restates the field
        /// defaults, leaving every delegate null and the cookie at 0 until the creator fills them
        /// in.
        /// </summary>
        internal RepresentationEventsSink_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnDeleteDelegate = null;
            m_OnNewDesignViewRepresentationDelegate = null;
            m_OnActivateDesignViewRepresentationDelegate = null;
            m_OnNewDesignViewDelegate = null;
            m_OnActivateDesignViewDelegate = null;
            m_OnNewPositionalRepresentationDelegate = null;
            m_OnActivatePositionalRepresentationDelegate = null;
            m_OnNewLevelOfDetailRepresentationDelegate = null;
            m_OnActivateLevelOfDetailRepresentationDelegate = null;
        }
    }
}
