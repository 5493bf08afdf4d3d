/*
 * Checks the enemy spawners with the random source replaced by GameDriver.Rolls, so spawn places
 * and waits come out the same on every run. The space spawner is checked for its difficulty pace,
 * its circle around the ship, its speed-up and its reset while the ship is hidden. Outside
 * spawners are cloned from a template, area spawners remove themselves after their count, and
 * ships leave their drops only when destroyed.
 */
using System.Linq;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework;
using Xunit;

namespace StarterGame2D.Tests
{
    public class SpawnerTests
    {
        static int Enemies()
        {
            return GameDriver.Live(o => o.TestObjectType(Scene.Type("nme"))).Count;
        }

        [Fact]
        public void TheSpaceSpawnerPutsEnemiesOnACircleAroundTheShipAtTheDifficultysPaceAndWaitsWhileItIsHidden()
        {
            GameDriver game = new GameDriver();
            TorqueUtil.Random = new GameDriver.Rolls(90, 1, 180, 0) { Fraction = 0.5 };
            game.Level(Scene.SpaceMapPath, Scene.SpaceMap, difficulty: 2);
            T2DSceneObject hero = Scene.Find("hero");
            ai_SpawnSpace spawner = Scene.Find<ai_SpawnSpace>("nme_spawn");
            Assert.Equal(1.8f, spawner.SpawnTime, 3);                   // 2 and 1, less 10 % on the hardest level
            Assert.Equal(0.9f, spawner.SpawnVariance, 3);

            game.Seconds(1.78);                                          // 0.9 + 1.8 x 0.5
            // Waiting 1.78 s and then 0.04 s more brackets the 1.8 s first wait, so the enemy must
            // appear between the two checks.
            Assert.Equal(0, Enemies());
            game.Seconds(0.04);
            T2DSceneObject first = Assert.Single(GameDriver.Live(o => o.TestObjectType(Scene.Type("nme"))));
            // It appears 75 units from the ship, which is still at the origin.
            Assert.InRange(Vector2.Distance(new Vector2(75, 0), first.Position), 0, 0.01f);

            // Moving the ship shows the circle is centred on where the ship is now: the next enemy
            // comes at (10, 85), 75 units below it.
            hero.Position = new Vector2(10, 10);
            game.Seconds(1.8);
            Assert.Equal(2, Enemies());
            Assert.Contains(GameDriver.Live(o => o.TestObjectType(Scene.Type("nme"))), o => Vector2.Distance(o.Position, new Vector2(10, 85)) < 0.01f);

            game.Seconds(11.5);                                          // 15 s in: the space map speeds it up by 5 %
            Assert.Equal(1.8f * 0.95f, spawner.SpawnTime, 3);
            Assert.Equal(0.9f * 0.95f, spawner.SpawnVariance, 3);
            int before = Enemies();
            hero.Visible = false;
            game.Seconds(3);
            Assert.Equal(before, Enemies());
            Assert.Equal(1.8f, spawner.SpawnTime, 3);                   // hidden, it starts again from its first pace
            Assert.Equal(0.9f, spawner.SpawnVariance, 3);
        }

        [Fact]
        public void ClonedOutsideSpawnersAndAreaSpawnersMakeTheirEnemiesThenTheAreaOneGoes()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            TorqueUtil.Random = new GameDriver.Rolls(180, 0, 0, 0, 0) { Fraction = 0.5 };
            // The template's spawner settings must survive cloning, which makes fresh components
            // filled by their CopyTo.
            Scene.Make("outside", 0, null, new ai_SpawnOutside { SpawnTemplate = Scene.Find("spaceEnemy0"), Target = hero, SpawnTime = 1, SpawnVariance = 0.5f, Enable = true });
            GameDriver.Spawn("outside", 0, 0);
            T2DSceneObject area = Scene.Register(Scene.Make(null, 20, null,
                new ai_SpawnArea { SpawnObject = Scene.Find("spaceEnemy1"), SpawnCount = 2, SpawnTime = 2, SpawnVariance = 0, SpawnEnabled = true, SpawnLocation = ai_SpawnArea.SpawnSide.Top }).At(0, -30));

            game.Seconds(1.02);                                          // 0.5 + 1 x 0.5
            T2DSceneObject outside = Assert.Single(GameDriver.Live(o => o.TestObjectType(Scene.Type("nme"))));
            Assert.InRange(Vector2.Distance(new Vector2(0, 75), outside.Position), 0, 0.01f);
            // At 2.02 s the area spawner, with a 2 s wait and no variance, has made an enemy on
            // its top side at (0, -40).
            game.Seconds(1);
            Assert.Contains(GameDriver.Live(o => o.TestObjectType(Scene.Type("nme"))), o => o.Position == new Vector2(0, -40));
            // By 6.12 s both of its enemies exist and the area spawner has unregistered itself.
            game.Seconds(4.1);
            Assert.Equal(2, GameDriver.Live(o => o.TestObjectType(Scene.Type("nme")) && o.Position.Y == -40).Count);
            Assert.False(area.IsRegistered);
        }

        [Fact]
        public void ADestroyedShipLeavesItsPiecesAndPrizeButAnUnloadedOneLeavesNothing()
        {
            GameDriver game = GameDriver.QuietSpace();
            Scene.Make("carrier", 6, "nme", new ai_SpawnOnRemove { SpawnObject = Scene.Find("spaceEnemy0"), Count = 3, Offset = 10, PrizePickup = Scene.Find("HealthPickup") },
                new gp_TakesDamage { HitPoints = 1 });
            T2DSceneObject carrier = GameDriver.Spawn("carrier", 50, 50);
            GameDriver.Spawn("carrier", -50, 50);

            carrier.Components.FindComponent<gp_TakesDamage>().DoDamage(1);
            game.Seconds(0.05);
            T2DSceneObject[] pieces = GameDriver.Live(o => o.Components.FindComponent<gp_PrizeDropComponent>() != null).ToArray();
            Assert.Equal(3, pieces.Length);
            // All three pieces land within the Offset of 10 around the carrier, and the health
            // prize sits on its exact spot.
            Assert.All(pieces, p => Assert.InRange(Vector2.Distance(p.Position, new Vector2(50, 50)), 0, 10));
            Assert.Single(GameDriver.Live(o => o.Components.FindComponent<gp_HealthBonus>() != null && o.Position == new Vector2(50, 50)));

            // Unloading unregisters the scene's objects without marking them for delete, so the
            // second carrier drops nothing, and everything registered while the scene was current,
            // pieces included, leaves the registry.
            Game.Instance.SceneLoader.UnloadLastScene();
            Assert.Empty(TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>());
        }
    }
}
