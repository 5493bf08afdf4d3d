/*
 * Builds in code the objects that the game's level scene files would hold, and registers builders
 * that the scene loader calls by scene path. Make puts an object together from a size, a type and
 * components; the small factories (Collides, Limits, Bullet, Effect, Enemy, Bomb) return preset
 * parts. Common lays down what every level shares and runs the level's own builder partway
 * through; SpaceMap and Planet wrap Common for each level. Templates are made and named but not
 * registered, and later steps find them by name, so the order of the Make calls matters.
 */
using System;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using StarterGame2D.GameKit.gameplay;

namespace StarterGame2D.Tests
{
    /// <summary>
    /// What the game's scene files would hold, built in code: templates are named and left
    /// unregistered, live objects are registered in the order a scene registers them.
    /// </summary>
    public static class Scene
    {
        public const string SpaceMapPath = "data\\levels\\Space_Map.txscene";
        public static readonly string[] Planets = { "Ice", "Jungle", "Desert", "Terran" };

        public static T2DSceneObject Find(string name)
        {
            return TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>(name);
        }

        public static T Find<T>(string name) where T : TorqueComponent
        {
            return Find(name).Components.FindComponent<T>();
        }

        public static TorqueObjectType Type(string name)
        {
            return TorqueObjectDatabase.Instance.GetObjectType(name);
        }

        /// <summary>A scene object of that name (null: unnamed), size and type with its components.</summary>
        public static T2DSceneObject Make(string name, float size, string type, params TorqueComponent[] components)
        {
            // A single number sets both axes, so every object made here is square.
            T2DSceneObject obj = new T2DSceneObject { Size = new Vector2(size) };
            if (type != null)
                obj.ObjectType = Type(type);
            foreach (TorqueComponent component in components)
                obj.Components.AddComponent(component);
            if (name != null)
                obj.Name = name;
            return obj;
        }

        /// <summary>A component made from its type's name with its properties set, as a scene file makes one.</summary>
        public static TorqueComponent Component(string typeName, object properties)
        {
            // The type is looked up in the game's assembly under the StarterGame2D namespace, so
            // "Boss_1_Component" becomes StarterGame2D.Boss_1_Component; the true argument allows
            // a non-public constructor.
            TorqueComponent component = (TorqueComponent)Activator.CreateInstance(typeof(Game).Assembly.GetType("StarterGame2D." + typeName), true);
            // Each property of the anonymous object is copied to the component property with the
            // same name, so every name given must exist on the component, or GetProperty returns
            // null and the copy throws.
            foreach (var property in properties.GetType().GetProperties())
                component.GetType().GetProperty(property.Name).SetValue(component, property.GetValue(properties));
            return component;
        }

        /// <summary>
        /// Returns the same object, so making, placing and registering can chain in one expression.
        /// </summary>
        public static T Register<T>(T obj) where T : TorqueObject
        {
            TorqueObjectDatabase.Instance.Register(obj);
            return obj;
        }

        /// <summary>
        /// An extension method, so a made object can be placed inline, as in Make(...).At(200, 0).
        /// </summary>
        public static T2DSceneObject At(this T2DSceneObject obj, float x, float y)
        {
            obj.Position = new Vector2(x, y);
            return obj;
        }

        public static T2DCollisionComponent Collides(string type, bool dieOnHit = false)
        {
            // A null type leaves CollidesWith null; dieOnHit sets KillCollision so the shot dies
            // on the hit, and otherwise no resolver is set.
            return new T2DCollisionComponent
            {
                CollidesWith = type == null ? null : Type(type),
                ResolveCollision = dieOnHit ? T2DPhysicsComponent.KillCollision : (T2DResolveCollisionDelegate)null,
            };
        }

        public static T2DWorldLimitComponent Limits(float halfWidth, float halfHeight, T2DWorldLimitMode mode)
        {
            // The box is centred on the origin: Limits(300, 200, ...) spans -300 to 300 in x and
            // -200 to 200 in y.
            return new T2DWorldLimitComponent
            {
                MoveLimitMin = new Vector2(-halfWidth, -halfHeight),
                MoveLimitMax = new Vector2(halfWidth, halfHeight),
                LimitMode = mode,
            };
        }

        /// <summary>A shot: deals damage to what it hits (of that type), dies on the hit and outside its limits.</summary>
        public static T2DSceneObject Bullet(string name, string type, string hits, int damage)
        {
            // A size-1 shot whose limits kill it at ±1000; its CollisionEffect is a fresh, unnamed
            // Effect template.
            return Make(name, 1, type, new T2DPhysicsComponent(), Collides(hits, true), Limits(1000, 1000, T2DWorldLimitMode.Kill),
                new gp_DealsDamage { HitPoints = damage, CollisionEffect = Effect(null) });
        }

        /// <summary>An effect that goes by itself after a second.</summary>
        public static T2DSceneObject Effect(string name)
        {
            return Make(name, 2, null, new gp_FadeAway { FadeSeconds = 1 });
        }

        /// <summary>An enemy ship: 3 hit points, 100 points, drops a silver star (when its odds say so).</summary>
        public static T2DSceneObject Enemy(string name, params TorqueComponent[] more)
        {
            // Type "nme" is what the player's bullets and the bomb blast collide with; the prize
            // lookup needs the SilverStar template to exist before any enemy is made.
            T2DSceneObject enemy = Make(name, 4, "nme", new T2DPhysicsComponent(), Collides("hero"),
                new gp_TakesDamage { HitPoints = 3, MaxHitPoints = 3, Points = 100, DestructionEffect = Effect(null), DestructionSound = GameJunkCompnent.GameSounds.explosion01 },
                new gp_PrizeDropComponent { ThePrize = Find("SilverStar"), PrizePercent = 0, BonusPercent = 0 });
            // Extra components come after the standard ones, which is how the minimap test adds
            // its element.
            foreach (TorqueComponent component in more)
                enemy.Components.AddComponent(component);
            return enemy;
        }

        /// <summary>The camera, the hero with its gun, the pickups' templates and the game holder with the level's control component.</summary>
        static void Common(Action level, TorqueComponent levelControl)
        {
            Register(new T2DSceneCamera { Name = "Camera", Extent = new Vector2(160, 90) });
            // The gun's bullet is made here under the name "PlayerBullet", which WeaponPickup
            // later finds by name, so the gun must come before the pickups.
            T2DSceneObject gun = Make("PlayerGun", 2, null,
                new player_TimerShoots { Projectile = Bullet("PlayerBullet", null, "nme", 1), FireRate = 0.25f, ProjectileCount = 1, ProjectileSpeed = 120, Enabled = false });
            T2DSceneObject hero = Make("hero", 6, "hero", new T2DPhysicsComponent(), new T2DCollisionComponent(), Limits(300, 200, T2DWorldLimitMode.Null),
                new gp_TakesDamage { HitPoints = 100, MaxHitPoints = 100, ThePlayer = true },
                new in_DualStickControls { PlayerGun = gun, Acceleration = 20, AttachCamera = true });
            hero.LinkPoints["gunmount"] = new Vector2(0, -2);
            // The hero is registered before the level builder runs, because SpaceMap and Control
            // find it by name.
            Register(hero);
            Make("UpOne", 2, null, new gp_FadeAway { FadeSeconds = 2 });
            Make("SpawnSafe", 8, null, new gp_FadeAway { FadeSeconds = 3 });
            Make("Shadow", 1, null);
            // The three star templates take their StarColor by parsing the same word used in their
            // name, so "Gold" gives GoldStar with StarType.Gold; Enum.Parse throws if StarType has
            // no such word.
            foreach (string colour in new[] { "Bronze", "Silver", "Gold" })
                Make(colour + "Star", 2, "BonusPickup", Collides("hero"),
                    new gp_StarBonus { StarColor = (gp_StarBonus.StarType)Enum.Parse(typeof(gp_StarBonus.StarType), colour), FadeSeconds = 10, PickupSound = GameJunkCompnent.GameSounds.powerUp1 });
            Make("HealthPickup", 2, "BonusPickup", Collides("hero"), new gp_HealthBonus { HitPoints = 25, FadeSeconds = 10, CollisionEffect = Effect(null) });
            Make("BombPickup", 2, "BonusPickup", Collides("hero"), new gp_BombBonus { FadeSeconds = 10, CollisionEffect = Bomb() });
            Make("WeaponPickup", 2, "BonusPickup", Collides("hero"),
                new gp_WeaponBonus { Projectile = Find("PlayerBullet"), ProjectileCount = 3, FireRate = 0.1f, ProjectileSpeed = 150, FadeSeconds = 10 });
            // The level's own objects come after the stars, which its enemies look up, and before
            // the holder.
            level();
            // The holder is built after the level and registered last, finding SpawnSafe by name;
            // a levelControl, when given, is added after gp_PlayerComponent.
            T2DSceneObject holder = Make("gamePlayHolder", 0, null,
                new gp_PlayerComponent { Playa = hero, SpawnSafe = Find("SpawnSafe"), StartHitPoints = 100, KillEmAll = true });
            if (levelControl != null)
                holder.Components.AddComponent(levelControl);
            Register(holder);
        }

        /// <summary>The bomb's blast: a big shot that takes 10 from every enemy it covers.</summary>
        static T2DSceneObject Bomb()
        {
            // At size 200 the blast reaches 100 each way from its centre, and its 10 damage is
            // more than an enemy's 3 hit points.
            return Make("Blast", 200, null, Collides("nme"), new gp_DealsDamage { HitPoints = 10 }, new gp_FadeAway { FadeSeconds = 1 });
        }

        public static void SpaceMap()
        {
            Common(SpaceObjects, new SpaceControlComponent());
            // This runs after Common because the target is the hero that Common registered.
            Find<ai_SpawnSpace>("nme_spawn").Target = Find("hero");
        }

        static void SpaceObjects()
        {
            // The four planets sit at ±200 on x and ±150 on y.
            Register(Make("IcePlanet", 20, null).At(200, 0));
            Register(Make("JunglePlanet", 20, null).At(0, 150));
            Register(Make("DesertPlanet", 20, null).At(-200, 0));
            Register(Make("TerranPlanet", 20, null).At(0, -150));
            Register(Make("PlanetGate", 10, null, new T2DCollisionComponent { CollidesWith = Type("hero"), OnCollision = BossCountComponent.PlanetJump }));
            Register(Make("nme_spawn", 0, "nme_spawner", new ai_SpawnSpace
            {
                SpawnTemplate0 = Enemy("spaceEnemy0"), SpawnTemplate1 = Enemy("spaceEnemy1"), SpawnTemplate2 = Enemy("spaceEnemy2"),
                SpawnTemplate3 = Enemy("spaceEnemy3"), SpawnTemplate4 = Enemy("spaceEnemy4"),
                SpawnTime = 2, SpawnVariance = 1, Enable = true,
            }));
        }

        /// <summary>A planet: every spawn template the control components name, the boss with its mounts, and the planet's control component.</summary>
        public static Action Planet(string planet, TorqueComponent boss, int guns)
        {
            // Building is deferred: nothing is made until the loader calls the returned action.
            return () =>
            {
                Common(() => PlanetObjects(boss, guns), null);
                // after the hero, whom it watches
                Register(Make(planet + "Control", 0, null, Control(planet)));
            };
        }

        static void PlanetObjects(TorqueComponent boss, int guns)
        {
            // These spawn templates are only made and named, never registered, so that the control
            // components can find them by name.
            foreach (string name in new[] { "3LD", "3RD", "3LU", "3RU", "3TR", "3TL", "3BR", "3BL", "2L", "2R", "1A", "1B", "1C", "1D", "6L", "6R" })
                Enemy("spawn_" + name);
            foreach (string name in new[] { "Spawn_5A", "Spawn_5B", "Spawn_5C", "Spawn_5D", "sineSpawnLeft", "sineSpawnRight" })
                Enemy(name);
            Effect("Electric");
            T2DSceneObject ship = Make("bossShip", 50, "boss", new T2DPhysicsComponent(), new BossCountComponent(), boss,
                new gp_Shadow { Shadow = Find("Shadow"), Angle = 135, Offset = 10, Percent = 85 });
            // i counts the link points, so they run along y 10 from x -20 in steps of 3: Engine1
            // at -20, Gun1 at -2 and LinkPoint9 at 19.
            int i = 0;
            foreach (string point in new[] { "Engine1", "Engine2", "Engine3", "Engine4", "Engine5", "Engine6", "Gun1", "Gun2", "Gun3", "Gun4", "Gun5", "Launcher1", "LinkPoint8", "LinkPoint9" })
            {
                ship.LinkPoints[point] = new Vector2(-20 + 3 * i++, 10);
                // Subtracting '0' turns point[3], the character after "Gun", into its number; with
                // guns at 3, Gun1 to Gun3 become damageable nme parts, Gun4 and Gun5 plain ones,
                // and Launcher1 fails the prefix test.
                bool gun = point.StartsWith("Gun") && point[3] - '0' <= guns;
                T2DSceneObject part = gun
                    ? Make(null, 2, "nme", Collides("hero"), new gp_TakesDamage { HitPoints = 2, MaxHitPoints = 2, Points = 500, DestructionEffect = Effect(null) })
                    : Make(null, 2, null);
                part.Mount(ship, point, true);
            }
        }

        public static string PlanetPath(string planet)
        {
            // For example, "Ice" gives data\levels\IcePlanet.txscene.
            return "data\\levels\\" + planet + "Planet.txscene";
        }

        /// <summary>The boss the planet's scene would carry: boss 1 to 4 with three guns at Gun1-3.</summary>
        public static TorqueComponent Boss(int number)
        {
            // Boss(2) looks up StarterGame2D.Boss_2_Component, so the anonymous object's names
            // must match that component's properties.
            return Component("Boss_" + number + "_Component", new { GunCount = 3, Speed = 10f, DestructionEffect = Effect(null), DestructionSound = GameJunkCompnent.GameSounds.explosion03 });
        }

        /// <summary>The builders of every level scene.</summary>
        public static void AllLevels(GameDriver game)
        {
            // Builders are keyed by scene path, which the load-screen test reads back as the
            // loaded scene's Path.
            Game.Instance.SceneLoader.Builders[SpaceMapPath] = SpaceMap;
            // Planets[i] pairs with boss i + 1: Ice with Boss_1, Jungle with 2, Desert with 3 and
            // Terran with 4; the bosses are made now, but their planets are built only when
            // loaded.
            for (int i = 0; i < 4; i++)
                Game.Instance.SceneLoader.Builders[PlanetPath(Planets[i])] = Planet(Planets[i], Boss(i + 1), 3);
        }

        static TorqueComponent Control(string planet)
        {
            // Find needs the hero to be registered already, which Planet ensures by calling this
            // after Common.
            T2DSceneObject hero = Find("hero");
            switch (planet)
            {
                case "Ice": return new IcePlanetControlComponent { Player = hero };
                case "Jungle": return new JunglePlanetControlComponent { Player = hero };
                case "Desert": return new DesertPlanetControlComponent { Player = hero };
                // Any name other than Ice, Jungle or Desert gets the Terran control.
                default: return new TerranPlanetControlComponent { Player = hero };
            }
        }
    }
}
