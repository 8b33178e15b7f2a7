/*
 * A solid, pushable rock object that runs its own physics each tick in Act. While not clicked, it
 * applies gravity and friction, moves by its speed, rides any object it stands on, and pushes
 * itself out of solid contacts. It then treats the screen bottom as a floor or deletes itself
 * below it, and wraps or clamps horizontally according to the screen-bound mode. While clicked, it
 * follows the cursor and sets its speed from how far it moved, so physics continues from that
 * speed once it is no longer clicked.
 */
using System;
using WindowsZoneAPI;
using System.Drawing;
using static WindowsZoneAPI.Module1;

namespace GHZrock
{
    [DebugEntryAttribute("GHZ Rock", "objects\\GHZrock\\GHZrock.ini", 0, 0, false)]
    public class GHZRock : GameObject
    {
        public override bool Pushable
        {
            get
            {
                return true;
            }
        }
        /// <summary>
        /// Sets the position and loads the animation from the same INI path that the debug entry
        /// attribute lists.
        /// </summary>
        public GHZRock(decimal X, decimal Y, bool right)
        {
            this.X = X;
            this.Y = Y;
            this.animationset = Animation.FromINI("objects\\GHZrock\\GHZrock.ini");
        }
        public override Module1.CollisionType Hit(GameObject ObjectHit, Module1.Side Side)
        {
            return Module1.CollisionType.Solid;
        }
        public override void Act()
        {
            bool standing = false;
            if (!clicked)
            {
                if (!ground)
                {
                    // Gravity adds 1.75 to the vertical speed each tick only while airborne, so a
                    // resting rock builds no downward speed.
                    yspeed += 1.75m;
                }
                if (xspeed != 0)
                {
                    if (!ground)
                    {
                        // Friction lowers the speed's magnitude toward zero without crossing it,
                        // because Math.Min caps the step at the current magnitude. For example, an
                        // airborne xspeed of -5 becomes -3.25, and a grounded xspeed of 1.0
                        // becomes 0 rather than -0.8.
                        xspeed -= Math.Sign(xspeed) * Math.Min(1.75m, Math.Abs(xspeed));
                    }
                    else
                    {
                        xspeed -= Math.Sign(xspeed) * Math.Min(1.8m, Math.Abs(xspeed));
                    }
                }
                // A zero speed leaves the facing direction unchanged.
                switch (Math.Sign(xspeed))
                {
                    case 1:
                        facingright = true;
                        break;
                    case -1:
                        facingright = false;
                        break;
                }
                X += xspeed;
                Y += yspeed;

                // Uses the ground state from the previous tick. The rock is carried by its
                // platform's horizontal movement since the last frame and is snapped onto the
                // platform's top.
                if (ground && objectstand != null)
                {
                    X += objectstand.Left - objectstand.lastpos.Left;
                    Bottom = objectstand.Top;
                }
                foreach (Module1.CollisionInfo info in CheckCollision())
                {
                    // This is a bit test, so contacts whose type combines Solid with other flags
                    // are also resolved.
                    if (Module1.isSet((uint)info.CollisionType, (uint)CollisionType.Solid))
                    {
                        // A contact reported on all sides is assigned to one side by the dominant
                        // speed axis, with ties going to the vertical axis. If the speed on the
                        // chosen axis is zero, the side stays Middle and no push-out happens below.
                        if (info.CollisionSide == Side.Middle)
                        {
                            if (Math.Abs(xspeed) > Math.Abs(yspeed))
                            {
                                switch (Math.Sign(xspeed))
                                {
                                    case -1:
                                        info.CollisionSide = Side.Right;
                                        break;
                                    case 1:
                                        info.CollisionSide = Side.Left;
                                        break;
                                }
                            }
                            else
                            {
                                switch (Math.Sign(yspeed))
                                {
                                    case -1:
                                        info.CollisionSide = Side.Bottom;
                                        break;
                                    case 1:
                                        info.CollisionSide = Side.Top;
                                        break;
                                }
                            }
                        }
                        // Each side moves the rock flush against the other object and drops only
                        // the speed component heading into it. Speed moving away from the object
                        // is kept.
                        switch (info.CollisionSide)
                        {
                            case Side.Top:
                                Bottom = info.ObjectHit.Top;
                                // The standing flag collects contact for this tick only, and
                                // ground is replaced from it after all checks.
                                standing = true;
                                objectstand = info.ObjectHit;
                                yspeed = Math.Min(yspeed, 0);
                                break;
                            case Side.Bottom:
                                Top = info.ObjectHit.Bottom;
                                yspeed = Math.Max(yspeed, 0);
                                break;
                            case Side.Left:
                                Right = info.ObjectHit.Left;
                                xspeed = Math.Min(xspeed, 0);
                                break;
                            case Side.Right:
                                Left = info.ObjectHit.Right;
                                xspeed = Math.Max(xspeed, 0);
                                break;

                        }
                    }
                }
                // If the screen bottom is not a floor, the rock is deleted once its top passes the
                // bottom of the screen that contains its rounded position. Otherwise that bottom
                // acts as the ground.
                if (!Module1.standonscreenbottom)
                {
                    if (Top >= Module1.get_CurrentScreenBounds(Point.Round(Position)).Bottom)
                        delete = true;
                }
                else
                {
                    if (Bottom >= Module1.get_CurrentScreenBounds(Point.Round(Position)).Bottom)
                    {
                        Bottom = Module1.get_CurrentScreenBounds(Point.Round(Position)).Bottom;
                        standing = true;
                        yspeed = Math.Min(yspeed, 0);
                        objectstand = null;
                    }
                }
                // Clearing objectstand while airborne stops the platform-carry step from running
                // on the next tick.
                ground = standing;
                if (!ground)
                {
                    objectstand = null;
                }
                switch (Module1.screenboundmode)
                {
                    // When the rock leaves one side, it reappears on the other side, shifted by
                    // one screen-bounds width in adjusted coordinates. The value lastpos is
                    // shifted too, so displacement measured as Left minus lastpos.Left does not
                    // jump by a screen width.
                    case (int)ScreenWindow.NonConstantHScrolling:
                        if (Left > Module1.screenbounds.Right)
                        {
                            Left = Module1.UnAdjustH(Module1.AdjustH(Left) - Module1.screenbounds.Width);
                            lastpos.X = Module1.UnAdjustH(Module1.AdjustH(lastpos.X) - Module1.screenbounds.Width);
                        }
                        else if (Right < Module1.screenbounds.Left)
                        {
                            Right = Module1.UnAdjustH(Module1.AdjustH(Right) + Module1.screenbounds.Width);
                            // The wrap is computed on lastpos.Right and then converted back to X
                            // by subtracting the width.
                            lastpos.X = Module1.UnAdjustH(Module1.AdjustH(lastpos.Right) + Module1.screenbounds.Width) - lastpos.Width;
                        }
                        break;
                    // In this mode, no horizontal bound handling takes place.
                    case 1:
                        break;
                    case (int)ScreenWindow.ConstantHVScrolling:
                        // The rock is clamped only while moving outward, and its speed is zeroed
                        // so that it stops at the edge.
                        if (Right >= Module1.screenbounds.Right && xspeed > 0)
                        {
                            Right = Module1.screenbounds.Right;
                            xspeed = 0;
                        }
                        else if (Left <= Module1.screenbounds.Left && xspeed < 0)
                        {
                            Left = Module1.screenbounds.Left;
                            xspeed = 0;
                        }
                        break;
                }
            }
            else
            {
                // Moves the rock by the cursor's movement since the previous tick. Updating
                // lastmouse keeps the next tick's delta relative to this one.
                X += Cursor.X - lastmouse.X;
                Y += Cursor.Y - lastmouse.Y;
                lastmouse = Cursor;
                // The speed becomes this tick's displacement from lastpos, so when the rock stops
                // being clicked, physics resumes with the speed of the drag.
                xspeed = Left - lastpos.Left;
                yspeed = Top - lastpos.Top;
            }
        }
    }
}
