// Stands in for EventToCommandBehavior of Telerik UI for WPF, which the package registry does not
// serve: the views run a command when a named event of an element is raised.
using System;
using System.Reflection;
using System.Windows;
using System.Windows.Input;

namespace Telerik.Windows.Controls
{
    public class EventBinding : Freezable
    {
        public static readonly DependencyProperty CommandProperty = DependencyProperty.Register(
            nameof(Command), typeof(ICommand), typeof(EventBinding), new PropertyMetadata(null));
        public static readonly DependencyProperty CommandParameterProperty = DependencyProperty.Register(
            nameof(CommandParameter), typeof(object), typeof(EventBinding), new PropertyMetadata(null));

        public ICommand Command { get => (ICommand)GetValue(CommandProperty); set => SetValue(CommandProperty, value); }
        public object CommandParameter { get => GetValue(CommandParameterProperty); set => SetValue(CommandParameterProperty, value); }
        public string EventName { get; set; }
        public bool PassEventArgsToCommand { get; set; }

        internal void Attach(DependencyObject target)
        {
            var eventInfo = target.GetType().GetEvent(EventName, BindingFlags.Public | BindingFlags.Instance);
            if (eventInfo == null)
                throw new ArgumentException("Event " + EventName + " not found on " + target.GetType().Name);
            var invoke = typeof(EventBinding).GetMethod(nameof(OnEvent), BindingFlags.NonPublic | BindingFlags.Instance);
            eventInfo.AddEventHandler(target, Delegate.CreateDelegate(eventInfo.EventHandlerType, this, invoke));
        }

        private void OnEvent(object sender, EventArgs e)
        {
            var parameter = PassEventArgsToCommand ? e : CommandParameter;
            if (Command != null && Command.CanExecute(parameter))
                Command.Execute(parameter);
        }

        protected override Freezable CreateInstanceCore() { return new EventBinding(); }
    }

    public class EventBindingCollection : FreezableCollection<EventBinding>
    {
    }

    public static class EventToCommandBehavior
    {
        public static readonly DependencyProperty EventBindingsProperty = DependencyProperty.RegisterAttached(
            "EventBindings", typeof(EventBindingCollection), typeof(EventToCommandBehavior), new PropertyMetadata(null));

        public static EventBindingCollection GetEventBindings(DependencyObject element)
        {
            var bindings = (EventBindingCollection)element.GetValue(EventBindingsProperty);
            if (bindings == null)
            {
                bindings = new EventBindingCollection();
                element.SetValue(EventBindingsProperty, bindings);
                ((System.Collections.Specialized.INotifyCollectionChanged)bindings).CollectionChanged += (s, e) =>
                {
                    if (e.NewItems != null)
                        foreach (EventBinding binding in e.NewItems)
                            binding.Attach(element);
                };
            }
            return bindings;
        }

        public static void SetEventBindings(DependencyObject element, EventBindingCollection value) { element.SetValue(EventBindingsProperty, value); }
    }
}
