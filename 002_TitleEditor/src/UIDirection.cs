/*
 * A nine-button direction picker that stores one GraphicsDirection and highlights the matching
 * button. Each click handler sets Direction, which repaints the buttons only when the value
 * changes. The handler then raises DirectionChanged regardless, so listeners hear every click,
 * even a repeat. Setting Direction from code repaints but raises nothing. The event field is
 * updated without locks through a compare-and-swap loop, and raising the event reads the field
 * once into a local.
 */
namespace TitleEditor
{
    using GraphicsEngine;
    using System;
    using System.Windows.Forms;

    public partial class UIDirection : UserControl
    {
        // Events
        public event DirectionChangedEventHandler DirectionChanged

        {
        // Retries when another thread replaced the field between the read and CompareExchange, so
        // a concurrent add is never lost.
        add
        {
            DirectionChangedEventHandler handler2;
            DirectionChangedEventHandler directionChangedEvent = this.DirectionChangedEvent;
            do
            {
                handler2 = directionChangedEvent;
                DirectionChangedEventHandler handler3 = (DirectionChangedEventHandler)System.Delegate.Combine(handler2, value);
                directionChangedEvent = System.Threading.Interlocked.CompareExchange<DirectionChangedEventHandler>(ref this.DirectionChangedEvent, handler3, handler2);
            }
            while ((directionChangedEvent != handler2));
        }
        // Uses the same retry loop as add. Delegate.Remove leaves the list unchanged when value is
        // not in it.
        remove
        {
            DirectionChangedEventHandler handler2;
            DirectionChangedEventHandler directionChangedEvent = this.DirectionChangedEvent;
            do
            {
                handler2 = directionChangedEvent;
                DirectionChangedEventHandler handler3 = (DirectionChangedEventHandler)System.Delegate.Remove(handler2, value);
                directionChangedEvent = System.Threading.Interlocked.CompareExchange<DirectionChangedEventHandler>(ref this.DirectionChangedEvent, handler3, handler2);
            }
            while ((directionChangedEvent != handler2));
        }

        }

        private GraphicsDirection m_Direction;

        public delegate void DirectionChangedEventHandler(object sender, EventArgs e);

        // Properties
        public GraphicsDirection Direction
        {
            get
            {
                return this.m_Direction;
            }
            set
            {
                // Equal values return early, so re-selecting the current direction does not touch
                // the buttons.
                if (value != this.m_Direction)
                {
                    this.m_Direction = value;
                    this.UpdateDirectionUI();
            }
        }
        }

        /// <summary>
        /// Holds the combined subscriber list; null means there are no subscribers.
        /// </summary>
        private DirectionChangedEventHandler DirectionChangedEvent;

        // Methods
        protected void OnDirectionChanged()
        {
            // Copying to a local first means an unsubscribe on another thread between the null
            // test and the call cannot lead to a null invocation.
            DirectionChangedEventHandler directionChangedEvent = this.DirectionChangedEvent;
            if (directionChangedEvent != null)
            {
                directionChangedEvent(this, EventArgs.Empty);
            }
        }
        private Button GetButtonByDirection(GraphicsDirection direction)
    {
        // Maps each of the nine named directions to its button; any other value gives null.
        switch (direction)
        {
            case GraphicsDirection.Center:
                return this.cmdCenter;

            case GraphicsDirection.Top:
                return this.cmdTop;

            case GraphicsDirection.TopLeft:
                return this.cmdTopLeft;

            case GraphicsDirection.TopRight:
                return this.cmdTopRight;

            case GraphicsDirection.Bottom:
                return this.cmdBottom;

            case GraphicsDirection.BottomLeft:
                return this.cmdBottomLeft;

            case GraphicsDirection.BottomRight:
                return this.cmdBottomRight;

            case GraphicsDirection.Left:
                return this.cmdLeft;

            case GraphicsDirection.Right:
                return this.cmdRight;

            default:
                return null;
        }

    }

    private void UpdateDirectionUI()
    {
        // Only direct children that are Buttons are grayed; controls nested deeper are left alone.
        foreach (Control c in this.Controls)
        {
            if (c is Button)
            {
                c.ForeColor = System.Drawing.Color.Gray;
            }
        }

        Button b = GetButtonByDirection(m_Direction);
        // With no matching button, every button stays gray and no direction appears selected.
        if (b != null)
            b.ForeColor = System.Drawing.Color.DarkGreen;
    }

    /// <summary>
    /// Every click handler keeps this order: set Direction first so listeners read the new value,
    /// then raise the event.
    /// </summary>
    private void cmdTopLeft_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.TopLeft;
        this.OnDirectionChanged();
    }

    private void cmdTop_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.Top;
        this.OnDirectionChanged();
    }

    private void cmdTopRight_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.TopRight;
        this.OnDirectionChanged();
    }

    private void cmdLeft_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.Left;
        this.OnDirectionChanged();
    }

    private void cmdRight_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.Right;
        this.OnDirectionChanged();
    }

    private void cmdBottomLeft_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.BottomLeft;
        this.OnDirectionChanged();
    }

    private void cmdBottom_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.Bottom;
        this.OnDirectionChanged();
    }

    private void cmdBottomRight_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.BottomRight;
        this.OnDirectionChanged();
    }

    private void cmdCenter_Click(object sender, EventArgs e)
    {
        this.Direction = GraphicsDirection.Center;
        // Raised even when Center was already selected, since the setter's equality check does not
        // gate the event.
        this.OnDirectionChanged();
    }

    }

}
