/*
 * Tests the COM event providers and sink helpers against StandInEventSource, and the
 * MultiPropertyDef factory. Each event test adds a handler through a provider and checks that
 * exactly one sink is registered for the sink interface. It then raises the event through Raise,
 * which calls that interface on every registered sink, and confirms the handler ran. Finally it
 * removes the handler and checks that no sink remains. Application events use C# event syntax,
 * while style and user-input events use explicit add_ and remove_ methods.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices.ComTypes;
using FenveTor.InnoCielo.Interop.BCPropStorage;
using ICRevitUtils;
using Inventor;
using Xunit;

namespace FenveTor.Tests
{
    /// <summary>
    /// 007's event plumbing against the stand-in event source: a handler added through a provider
    /// connects a sink helper, the source's event reaches the handler, and removing the last
    /// handler disconnects.
    /// </summary>
    public class InventorEventProviderTests
    {
        [Fact]
        public void ApplicationEvents_HandlerIsConnectedCalledAndDisconnected()
        {
            var application = new StandInEventSource();
            // The source's sinks are checked only after a handler is added, so the test asserts
            // nothing about the state before that.
            var provider = new ApplicationEventsSink_EventProvider(application);
            int calls = 0;
            ApplicationEventsSink_OnQuitEventHandler handler = args => calls++;

            provider.OnQuit += handler;
            Assert.Single(application.Sinks<ApplicationEventsSink>());
            // The connected helper forwards OnQuit to the handler, so one raise makes calls 1.
            application.Raise<ApplicationEventsSink>(sink => sink.OnQuit());
            Assert.Equal(1, calls);

            provider.OnQuit -= handler;
            // Removing the only handler has to unadvise the helper, leaving no sink for this
            // interface.
            Assert.Empty(application.Sinks<ApplicationEventsSink>());
        }

        [Fact]
        public void StyleEvents_HandlerIsConnectedCalledAndDisconnected()
        {
            var styles = new StandInEventSource();
            var provider = new StyleEventsSink_EventProvider(styles);
            object[] received = null;
            // The handler keeps the argument array, so the string passed to OnNewStyle comes back
            // as a one-element object array.
            StyleEventsSink_OnNewStyleEventHandler handler = args => received = args;

            provider.add_OnNewStyle(handler);
            Assert.Single(styles.Sinks<StyleEventsSink>());
            styles.Raise<StyleEventsSink>(sink => sink.OnNewStyle("Default"));
            Assert.Equal(new object[] { "Default" }, received);

            provider.remove_OnNewStyle(handler);
            Assert.Empty(styles.Sinks<StyleEventsSink>());
        }

        [Fact]
        public void UserInputEvents_HandlerIsConnectedCalledAndDisconnected()
        {
            var userInput = new StandInEventSource();
            var provider = new UserInputEventsSink_EventProvider(userInput);
            int calls = 0;
            UserInputEventsSink_OnStartCommandEventHandler handler = args => calls++;

            provider.add_OnStartCommand(handler);
            Assert.Single(userInput.Sinks<UserInputEventsSink>());
            userInput.Raise<UserInputEventsSink>(sink => sink.OnStartCommand());
            Assert.Equal(1, calls);

            provider.remove_OnStartCommand(handler);
            Assert.Empty(userInput.Sinks<UserInputEventsSink>());
        }

        [Fact]
        public void Dispose_DisconnectsEveryHandler()
        {
            // One source serves all three providers, and Sinks and Raise tell the connections
            // apart by sink interface.
            var source = new StandInEventSource();
            var application = new ApplicationEventsSink_EventProvider(source);
            var styles = new StyleEventsSink_EventProvider(source);
            var userInput = new UserInputEventsSink_EventProvider(source);
            int calls = 0;
            // Two handlers on one provider, so Dispose has to drop a sink that serves more than
            // one event.
            application.OnQuit += args => calls++;
            application.OnReady += args => calls++;
            styles.add_OnNewStyle(args => calls++);
            userInput.add_OnStartCommand(args => calls++);

            // Every handler is still attached when Dispose runs, so calls staying 0 shows that
            // Dispose disconnects the sinks by itself.
            application.Dispose();
            styles.Dispose();
            userInput.Dispose();
            source.Raise<ApplicationEventsSink>(sink => { sink.OnQuit(); sink.OnReady(); });
            source.Raise<StyleEventsSink>(sink => sink.OnNewStyle("Default"));
            source.Raise<UserInputEventsSink>(sink => sink.OnStartCommand());
            Assert.Equal(0, calls);
        }

        /// <summary>
        /// 007 has no provider for representation events, only the sink helper, so the test
        /// advises and unadvises the helper itself as a provider would.
        /// </summary>
        [Fact]
        public void RepresentationEvents_HelperIsConnectedCalledAndDisconnected()
        {
            var representations = new StandInEventSource();
            var helper = new RepresentationEventsSink_SinkHelper();
            // The delegate sets the out parameter, and OnDelete is raised below with handlingCode
            // passed by ref, so the value set here reaches the test.
            helper.m_OnDeleteDelegate = (_Document document, object id, EventTimingEnum timing, NameValueMap context, out HandlingCodeEnum code) => code = (HandlingCodeEnum)2;
            // The sink interface's GUID selects its connection point on the source.
            Guid iid = typeof(RepresentationEventsSink).GUID;
            IConnectionPoint connectionPoint;
            representations.FindConnectionPoint(ref iid, out connectionPoint);

            // Advise writes the cookie straight into m_dwCookie, and Unadvise below must pass that
            // same cookie.
            connectionPoint.Advise(helper, out helper.m_dwCookie);
            Assert.Single(representations.Sinks<RepresentationEventsSink>());
            HandlingCodeEnum handlingCode = 0;
            representations.Raise<RepresentationEventsSink>(sink => sink.OnDelete(null, "Rep1", 0, null, ref handlingCode));
            Assert.Equal((HandlingCodeEnum)2, handlingCode);

            connectionPoint.Unadvise(helper.m_dwCookie);
            Assert.Empty(representations.Sinks<RepresentationEventsSink>());
        }
    }

    public class MultiPropertyDefTests
    {
        [Fact]
        public void Definitions_KeepWhatTheCallerGives_AndDefaultTheRest()
        {
            var direction = bcpsPropertyDirection.bcpsLinkVersionAndThumbnailToWorkpathOnly;
            // Both definitions share a table and a direction; only the second one passes an order
            // and the hidden flag.
            var definitions = new List<MultiPropertyDef>
            {
                MultiPropertyDef.CreateInstance("Title", "DOCUMENT", "Title", direction),
                MultiPropertyDef.CreateInstance("Number", "DOCUMENT", "Drawing number", direction, 2, true),
            };

            // ConvertAll keeps list order, so the names match the order of creation.
            Assert.Equal(new[] { "Title", "Number" }, definitions.ConvertAll(d => d.AppName));
            Assert.Equal("Drawing number", definitions[1].DispName);
            Assert.All(definitions, d => Assert.Equal("DOCUMENT", d.TblName));
            Assert.All(definitions, d => Assert.Equal(direction, d.UpdateDir));
            // When no order or hidden flag is given, CreateInstance defaults them to -1 and false.
            Assert.Equal(-1, definitions[0].Order);
            Assert.False(definitions[0].Hidden);
            Assert.Equal(2, definitions[1].Order);
            Assert.True(definitions[1].Hidden);
        }
    }
}
