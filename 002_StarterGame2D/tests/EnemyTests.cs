/*
 * Drives single enemy ships with each movement or gun component for a set time and checks where
 * they end up, which way they face and when they fire. Fixed dice (Rolls) pin down the random
 * speeds, angles and fire intervals. The tests also cover guns that sweep about a spinning mount,
 * camera guns that fire only on screen, and a chaser that turns, flies and fires at the hero.
 */
using System;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework;
using StarterGame2D.GameKit.ai;
using Xunit;

namespace StarterGame2D.Tests
{
    public class EnemyTests
    {
        /// <summary>
        /// Registers an enemy carrying only the given components at (x, y), rotated as asked.
        /// </summary>
        static T2DSceneObject Ship(float x, float y, float rotation, params TorqueComponent[] components)
        {
            T2DSceneObject ship = Scene.Enemy(null, components).At(x, y);
            ship.Rotation = rotation;
            return Scene.Register(ship);
        }

        /// <summary>
        /// Within half a unit counts as there.
        /// </summary>
        static void Near(float x, float y, T2DSceneObject ship)
        {
            Assert.True(Vector2.Distance(new Vector2(x, y), ship.Position) < 0.5f, "at " + ship.Position);
        }

        [Fact]
        public void MovementPatternsTurnTheirShipsAndSetTheVelocityThatMovesThem()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            // Angle 90 is rightward, so 10 units a second ends at (10, -60).
            T2DSceneObject forward = Ship(0, -60, 0, new ai_MoveForward { Angle = 90, Speed = 10 });
            // Moves at Angle 180, which is down the screen, but faces FireAngle 45.
            T2DSceneObject direct = Ship(0, 60, 0, new ai_DirectVelocity { Angle = 180, FireAngle = 45, Speed = 10 });
            T2DSceneObject arc = Ship(-60, 0, 0, new ai_ArcForward { RotateSpeed = 90, Speed = 10 });
            T2DSceneObject loops = Ship(60, 0, 0, new ai_Loops { StepOneTime = 0.5f, StepOneAngle = 90, StepTwoTime = 1.5f, RotateSpeed = 180, Speed = 10 });
            T2DSceneObject towards = Ship(50, 50, 0, new ai_MoveTowards { Target = hero, Speed = 10, Enable = true });
            T2DSceneObject disabled = Ship(-30, 60, 0, new ai_ArcForward { RotateSpeed = 90, Speed = 10, Enable = false },
                new ai_MoveTowards { Target = hero, Speed = 10, Enable = false }, new ai_FaceObject { Target = hero, RotateSpeed = 90, Enable = false });
            // Starting at 90 and turning 90° a second toward the hero, it reaches about 180.
            T2DSceneObject face = Ship(0, -30, 90, new ai_FaceObject { Target = hero, RotateSpeed = 90, Enable = true });
            T2DSceneObject wave = Ship(-64, 30, 0, new ai_WaveMotion { Speed = 10, Frequency = 1, Left2Right = true });
            TorqueUtil.Random = new GameDriver.Rolls { Fraction = 0.25 };
            // With every fraction 0.25, the heading is 90 (a quarter of 0..360), the spin is -45
            // (a quarter of -90..90) and the speed is 15 (10 + 0.25 × 20). One second gives (115,
            // 0) and rotation 45.
            T2DSceneObject random = Ship(100, 0, 0, new ai_RandomVelocity { MinAngle = 0, MaxAngle = 360, MinSpeed = 10, MaxSpeed = 30, MinRotationSpeed = -90, MaxRotationSpeed = 90 });
            T2DSceneObject turret = Ship(-100, 0, 0);
            // The turret spins 45° a second under the gun, so the gun's swing is measured against
            // the turret's rotation.
            turret.Components.FindComponent<T2DPhysicsComponent>().AngularVelocity = 45;
            T2DSceneObject gun = Scene.Make(null, 2, null, new ai_SwingGun { RotateSpeed = 60, AngleRight = 30, AngleLeft = -30 });
            gun.Mount(turret, "", true);
            // Without this the gun would turn with the turret instead of sweeping on its own.
            gun.TrackMountRotation = false;
            Scene.Register(gun);

            game.Seconds(1);
            Near(10, -60, forward);
            Assert.Equal(90, forward.Rotation);
            Near(0, 70, direct);
            Assert.Equal(45, direct.Rotation);
            Assert.InRange(arc.Rotation, 89, 91);
            // Turning 90° a second at speed 10 traces a quarter of a circle 40 long, so the radius
            // is 20/π. The ship ends 20/π right and 20/π up.
            Near(-60 + 20 / MathHelper.Pi, -20 / MathHelper.Pi, arc);      // a quarter circle of length 10
            Assert.InRange(loops.Rotation, 179, 181);
            // 10 units along the diagonal toward the hero.
            Near(50 - 10 / (float)Math.Sqrt(2), 50 - 10 / (float)Math.Sqrt(2), towards);
            Near(-30, 60, disabled);                                        // disabled, none of them moves or turns it
            Assert.Equal(0, disabled.Rotation);
            Assert.InRange(face.Rotation, 179, 181);
            Assert.Equal(-54, wave.Position.X, 0.5);                      // along X at Speed, down the sine's first rise
            Assert.InRange(wave.Position.Y, 31, 35);
            Assert.InRange(wave.Rotation, 90, 180);
            Assert.Equal(45, random.Rotation, 1);                           // a quarter of 0..360, then a second's spin
            Assert.Equal(-45, random.Components.FindComponent<T2DPhysicsComponent>().AngularVelocity, 1); // a quarter of -90..90
            Near(115, 0, random);
            Assert.InRange(gun.Rotation - turret.Rotation, -30, 32);       // swings about its mount's heading
            game.Seconds(1.5);
            Assert.InRange(gun.Rotation - turret.Rotation, -32, 30);
        }

        [Fact]
        public void EnemyGunsFireAtRandomIntervalsInTheirWindowAndTheirShotsHurtTheShipAndDieOutsideTheirBox()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            T2DSceneObject bullet = Scene.Bullet("nmeBullet", "nme_bullet", "hero", 10);
            // A fraction of 0 makes the first interval FireRate - RateVariance, that is 0.5 s.
            TorqueUtil.Random = new GameDriver.Rolls { Fraction = 0 };
            T2DSceneObject shooter = Ship(0, -60, 180, new ai_TimerShoots { Projectile = bullet, FireRate = 1, RateVariance = 0.5f, ProjectileSpeed = 100, FireSound = GameJunkCompnent.GameSounds.laser1, Enabled = true });
            Func<int> shots = () => GameDriver.Live(o => o.TestObjectType(Scene.Type("nme_bullet"))).Count;

            game.Seconds(0.49);
            Assert.Equal(0, shots());
            game.Seconds(0.03);                                             // FireRate - RateVariance
            Assert.Equal(1, shots());
            Assert.Equal("laser1", game.LastSound);
            game.Seconds(0.6);
            // The downward shot at speed 100 covers the 60 units to the hero and takes 10 of its
            // 100 hit points.
            Assert.Equal(90, hero.Components.FindComponent<gp_TakesDamage>().HitPoints);

            ((GameDriver.Rolls)TorqueUtil.Random).Fraction = 1;
            // Turned to fire rightward, away from the hero.
            shooter.Rotation = 90;
            game.Seconds(0.5);
            Assert.Equal(1, shots());                                       // the next waits the whole FireRate
            game.Seconds(1.2);
            Assert.Equal(1, shots());                                       // one gone past x = 128, one flying
        }

        [Fact]
        public void CameraGunsCountOnlyOnScreenAndChasersTurnToTheirTargetFlyAndFire()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            T2DSceneObject bullet = Scene.Bullet("nmeBullet", "nme_bullet", "hero", 10);
            TorqueUtil.Random = new GameDriver.Rolls { Fraction = 0 };
            // At y = -100 this camera gun is off screen, so its timer does not fire.
            T2DSceneObject offScreen = Ship(-70, -100, 180, new ai_TimerShoots_camera { Projectile = bullet, FireRate = 1, RateVariance = 0.5f, ProjectileSpeed = 50, Enabled = true });
            T2DSceneObject chaser = Ship(40, 0, 0, new ai_Chase { Target = hero, Speed = 10, RotateSpeed = 180, Projectile = bullet, FireRate = 1, RateVariance = 0.5f, ProjectileSpeed = 50 });
            // Counts the bullets within three units of a ship's x, which tells the two guns' shots
            // apart.
            Func<T2DSceneObject, int> shotsFrom = ship => GameDriver.Live(o => o.TestObjectType(Scene.Type("nme_bullet")) && Math.Abs(o.Position.X - ship.Position.X) < 3).Count;

            game.Seconds(0.6);
            Assert.Equal(0, shotsFrom(offScreen));
            // Folds negative angles into 0..360 before the check. The hero lies to the chaser's
            // left.
            Assert.InRange((chaser.Rotation % 360 + 360) % 360, 260, 280);                     // turned to face the ship on its left
            Assert.True(chaser.Position.X < 40);
            Assert.Single(GameDriver.Live(o => o.TestObjectType(Scene.Type("nme_bullet"))));

            // Moved into view, the camera gun fires within 0.6 s.
            offScreen.Position = new Vector2(-70, -40);
            game.Seconds(0.6);
            Assert.Equal(1, shotsFrom(offScreen));
        }
    }
}
