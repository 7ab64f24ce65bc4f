/*
 * Builds one playable stage from a text grid, runs its per-frame rules and draws it. The
 * constructor calls LoadTiles, where each character becomes a Tile and may also place an
 * ingredient, power-up, stair, enemy or the player at that cell. It then loads HUD art, music and
 * sounds and picks a track by level index. Each Update either waits on the intro or advances a
 * frame counter that drives music changes and a 60-second time-out, moves every entity, resolves
 * pickups and enemy contacts, and flags completion once the counted ingredients are collected.
 * Draw shows the intro, the time-out screen or the play view to match that state.
 */
using System;
using System.IO;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;

namespace LetHimCook
{
    /// <summary>
    /// A uniform grid of tiles with collections of ingredients and enemies.
    /// The level owns the player and controls the game's win and lose
    /// conditions as well as scoring.
    /// </summary>
    internal class Level
    {
        // Physical structure of the level.
        private Tile[,] tiles;
        /// <summary>
        /// Only read for the viewport's title-safe area, which anchors both HUD rows.
        /// </summary>
        private GraphicsDeviceManager _graphics;
        /// <summary>
        /// Used for the intro, time-out and death screens and the hint text, and measured by both
        /// HUDs for their row height.
        /// </summary>
        private SpriteFont hudFont;

        /// <summary>
        /// HUD icons, one per ingredient kind. Each is drawn black until the matching flag below is
        /// set, and in its own colours after that.
        /// </summary>
        private Texture2D tomatoIngred;
        private Texture2D pepperIngred;
        private Texture2D meatIngred;
        private Texture2D oliveIngred;
        private Texture2D doughIngred;
        private Texture2D noodleIngred;

        private Texture2D heart;
        private Texture2D myTexture;
        /// <summary>
        /// One flag per ingredient kind, set by the first pickup of that kind. A single flag covers
        /// the whole list, so with two tomatoes the icon turns white after the first one even
        /// though completion still waits for the second.
        /// </summary>
        private bool tomatoCollected = false;
        private bool pepperCollected = false;
        private bool meatCollected = false;
        private bool oliveCollected = false;
        private bool doughCollected = false;
        private bool noodleCollected = false;


        /// <summary>
        /// Sum of the PointValue of every ingredient collected in this level. Books and pans add
        /// nothing, and each new Level starts at zero.
        /// </summary>
        public int Score
        {
            get { return score; }
        }
        private int score;

        /// <summary>
        /// Set by OnExitReached once the completion sums match. Nothing in this class clears it
        /// afterwards.
        /// </summary>
        public bool ReachedExit
        {
            get { return reachedExit; }
        }

        /// <summary>
        /// The batch handed to the constructor. DrawShadowedString draws through it rather than
        /// through the batch passed to Draw.
        /// </summary>
        SpriteBatch _spriteBatch;
        /// <summary>
        /// Pixel point where the player spawns and where it is sent back on each enemy hit. Set by
        /// LoadStartTile and set again by LoadAttackTile.
        /// </summary>
        Vector2 start;

        /// <summary>
        /// Tile coordinates of the '1' start cell, written by LoadStartTile and read by
        /// LoadAttackTile.
        /// </summary>
        public int playerPosX;
        public int playerPosY;
        

        private bool reachedExit;

        private readonly Random random = new Random(354668);

        // Entities in the level.
        private Player player;
        /// <summary>
        /// song opens level 0 and restarts when the intro is dismissed, and song2 replaces it once
        /// more than 40 whole seconds have passed. song3 opens level 1 and song4 replaces it the
        /// same way. song5 opens level 2.
        /// </summary>
        Song song;
        Song song2;
        Song song3;
        Song song4;
        Song song5;

        /// <summary>
        /// itemCollected plays on pickups that are visible, quack on a stomp, hurt when contact
        /// costs a life, fail when lives reach zero, and ring on completion.
        /// </summary>
        SoundEffect itemCollected, hurt, quack, fail, ring, level2Complete; 

        /// <summary>
        /// Values 0, 1 and 2 select the music, the ingredient kinds counted for completion and the
        /// hint text. Any other value gets no music change, no hints and a completion total of
        /// zero.
        /// </summary>
        public int levelIndex;

        /// <summary>
        /// Overlays for zero lives and for the time-out. Update clears each one's stop flag to show
        /// it and sets the flag again when Space is pressed. Draw reads nt.stop to choose the
        /// time-out screen over the play view.
        /// </summary>
        private DeathScreen ds;
        private NoTime nt;

        /// <summary>
        /// Counts Update calls after the intro while lives remain. Integer division by 60 gives
        /// whole seconds at the default 60 updates per second. At 900 calls (15 seconds) power-ups
        /// appear, and at 3600 calls (60 seconds) the time-out starts.
        /// </summary>
        public int levelTimeElapsed = 0;

        /// <summary>
        /// Counts the OnExitReached calls that played the ring, which limits the ring to the first
        /// 60 calls.
        /// </summary>
        public int ringSoundTimeElapsed = 0;

        public Player Player { get { return player; } }

        /// <summary>
        /// Created only for level index 0, so other levels leave it null. Update and Draw test
        /// levelIndex first, so it is only read on level 0.
        /// </summary>
        private Intro intro;

        /// <summary>
        /// Make each mid-level track change happen once. Without them MediaPlayer.Play would
        /// restart the song on every call inside the time window.
        /// </summary>
        public bool song2Played = false;
        public bool song4Played = false;

        /// <summary>
        /// Null until LoadAttackTile runs, and replaced by a new sprite on each call.
        /// </summary>
        public AttackTileSprite AttackTileSprite { get { return attackTileSprite; } }

        public ContentManager Content { get { return content; } }

        /// <summary>
        /// Ground and flying enemies are kept in separate lists, but their update loops apply the
        /// same stomp and damage rules.
        /// </summary>
        private List<Enemy> enemies = new List<Enemy>();

        private List<FlyingEnemy> flyingenemies = new List<FlyingEnemy>();

        private AttackTileSprite attackTileSprite;

        /// <summary>
        /// Pixel centre of the 'X' cell, or InvalidPosition while no exit has been loaded.
        /// LoadExitTile compares against this sentinel to reject a second exit.
        /// </summary>
        private Point exit = InvalidPosition;
        /// <summary>
        /// One list per pickup kind, filled while the tiles load and never shrunk. Pickups are
        /// tracked by each item's collected flag, so Count stays equal to the number placed in the
        /// file.
        /// </summary>
        private List<Tomato> tomatoes = new List<Tomato>();
        private List<Pepper> peppers = new List<Pepper>();
        private List<Meat> meats = new List<Meat>();
        private List<Olive> olives = new List<Olive>();
        private List<Dough> doughes = new List<Dough>();
        private List<Noodle> noodles = new List<Noodle>();
        private List<Book> books = new List<Book>();
        private List<Pan> pans = new List<Pan>();
        private List<Stair> stairs = new List<Stair>();

        /// <summary>
        /// Maps each stair to a one-entry dictionary from its tile x to its tile y. UpdateStairs
        /// uses it to find the grid cell to block once the stair is shown.
        /// </summary>
        Dictionary<Stair, Dictionary<int, int>> stairLocations = new Dictionary<Stair, Dictionary<int, int>>();



        /// <summary>
        /// Static fields are initialized before any instance field, so the exit initializer above
        /// already sees (-1, -1). A real cell centre is always at least 16 in each axis, so it can
        /// never equal this value.
        /// </summary>
        private static readonly Point InvalidPosition = new Point(-1, -1);


        // Level content.
        private ContentManager content;

        (int, int) checkpoint = (-1, -1);


        /// <summary>
        /// Shared game object. Its livesCounter carries lives across levels, and its ExitGame
        /// closes the program.
        /// </summary>
        public Game1 game;

      
        /// <summary>
        /// Constructs a new level.
        /// </summary>
        /// <param name="serviceProvider">
        /// The service provider that will be used to construct a ContentManager.
        /// </param>
        /// <param name="fileStream">
        /// A stream containing the tile data.
        /// </param>
        public Level(IServiceProvider serviceProvider, int levelIndex, Stream fileStream, GraphicsDeviceManager g, SpriteBatch s, Game1 game)
        {
            // Create a new content manager to load content used just by this level.
            content = new ContentManager(serviceProvider, "Content");

            // Tiles load before game, _graphics, _spriteBatch and levelIndex are assigned below.
            // Entities built by the loaders receive this Level in that state.
            LoadTiles(fileStream);

            _graphics = g;
            _spriteBatch = s;

            // Load fonts
            hudFont = Content.Load<SpriteFont>("Fonts/Hud");

            // images of ingredients used in the HUD
            tomatoIngred = Content.Load<Texture2D>("pizza-ingredients/tomato");
            pepperIngred = Content.Load<Texture2D>("pizza-ingredients/peppers");
            meatIngred = Content.Load<Texture2D>("Meat");
            oliveIngred = Content.Load<Texture2D>("pizza-ingredients/olives");
            doughIngred = Content.Load<Texture2D>("pizza-ingredients/dough");
            noodleIngred = Content.Load<Texture2D>("noodles");

            //loading song file
            song = Content.Load<Song>("music/song1");
            song2 = Content.Load<Song>("music/song2");
            song3 = Content.Load<Song>("music/song3");
            song4 = Content.Load<Song>("music/song4");
            song5 = Content.Load<Song>("music/song5");


            // Heart sprite for the lives row drawn by DrawHud2.
            heart = Content.Load<Texture2D>("heart");

            //sound effect 
            itemCollected = Content.Load<SoundEffect>("music/item");
            hurt = Content.Load<SoundEffect>("music/hurt");
            quack = Content.Load<SoundEffect>("music/quack");
            fail = Content.Load<SoundEffect>("music/fail");
            ring = Content.Load<SoundEffect>("music/ring");
            // Assigned only here, after LoadTiles. The branch below reads the field, which holds
            // the same value as the parameter.
            this.levelIndex = levelIndex;
            // Only level 0 creates the intro and sets lives to 3. Later levels keep whatever count
            // Game1 already holds.
            if (levelIndex == 0)
            {
                intro = new Intro(this, game, serviceProvider);
                // Music starts here even on level 0, but Update pauses it on every call until the
                // intro is dismissed.
                MediaPlayer.Play(song);
                MediaPlayer.Volume = 0.5f;
                game.livesCounter = 3;
            }
            else if (levelIndex == 1)
            {
                MediaPlayer.Play(song3);
                MediaPlayer.Volume = 0.5f;
            }
            else if (levelIndex == 2)
            {
                MediaPlayer.Play(song5);
                // Level 2 plays at half the volume used by the other two levels.
                MediaPlayer.Volume = 0.25f;
            }

            this.game = game;
            // Both overlays are created for every level, after game has been stored.
            ds = new DeathScreen(this, game);
            nt = new NoTime(this, game);
        }

        /// <summary>
        /// Iterates over every tile in the structure file and loads its
        /// appearance and behavior. This method also validates that the
        /// file is well-formed with a player start point.
        /// </summary>
        /// <param name="fileStream">
        /// A stream containing the tile data.
        /// </param>
        private void LoadTiles(Stream fileStream)
        {
            // Load the level and ensure all of the lines are the same length.
            int width;
            List<string> lines = new List<string>();
            using (StreamReader reader = new StreamReader(fileStream))
            {
                // An empty stream yields a null first line, and reading its Length then throws.
                // Otherwise the first line's length becomes the grid width that every later line
                // must match.
                string line = reader.ReadLine();
                width = line.Length;
                while (line != null)
                {
                    lines.Add(line);
                    // lines.Count is read after the Add, so it is the 1-based number of the
                    // offending line. For example, a short third line reports 3.
                    if (line.Length != width)
                        throw new Exception(string.Format("The length of line {0} is different from all preceeding lines.", lines.Count));
                    line = reader.ReadLine();
                }
            }

            // Allocate the tile grid.
            tiles = new Tile[width, lines.Count];

            // Loop over every tile position,
            for (int y = 0; y < Height; ++y)
            {
                for (int x = 0; x < Width; ++x)
                {
                    // to load each tile.
                    char tileType = lines[y][x];
                    // The grid is indexed [x, y] while the text is read as lines[y][x]. Width is
                    // dimension 0 of the grid and Height is dimension 1.
                    tiles[x, y] = LoadTile(tileType, x, y);
                }
            }

            // Verify that the level has a player start point
            if (Player == null)
                throw new NotSupportedException("A level must have a starting point.");
            
        }

        /// <summary>
        /// Loads an individual tile's appearance and behavior.
        /// </summary>
        /// <param name="tileType">
        /// The character loaded from the structure file which
        /// indicates what should be loaded.
        /// </param>
        /// <param name="x">
        /// The X location of this tile in tile space.
        /// </param>
        /// <param name="y">
        /// The Y location of this tile in tile space.
        /// </param>
        /// <returns>The loaded tile.</returns>
        private Tile LoadTile(char tileType, int x, int y)
        {
            // Character codes are case-sensitive: 'P' places a pepper while 'p' places a pan.
            // Pickups, enemies, stairs and the start cell all return a passable untextured tile,
            // so the object sits over open space.
            switch (tileType)
            {
                // Blank space
                case '.':
                    return new Tile(null, TileCollision.Passable);

                // An impassable cell with no texture. DrawTiles skips it, so it blocks movement
                // without being seen.
                case 'I':
                    return new Tile(null, TileCollision.Impassable);
                // Exit
                case 'X':
                    return LoadExitTile(x, y);

                

                case 'T': 
                    return LoadTomatoTile(x, y);

                case 'P':
                    return LoadPepperTile(x, y);

                case 'M':
                    return LoadMeatTile(x, y);

                case 'O':
                    return LoadOliveTile(x, y);

                case 'D':
                    return LoadDoughTile(x, y);

                case 'N':
                    return LoadNoodleTile(x, y);

                // Floating platform
                case '-':
                    // Platform cells use the Tiles/Tile2 texture. How Platform differs from
                    // Impassable is decided by whatever reads GetCollision.
                    return LoadTile("Tile2", TileCollision.Platform);

                // Enemies
                case 'A':
                    return LoadEnemyTile(x, y, "Duck");
                case 'F':
                    return LoadFlyingEnemyTile(x, y, "BlueBird");

                case 'B':
                    return LoadBookTile(x, y);

                case 'p':
                    return LoadPanTile(x, y);

                case '@':
                    return LoadStairTile(x, y);

                // Player 1 start point
                case '1':
                    return LoadStartTile(x, y);

                // Impassable block
                case '#':
                    // Loads Tiles/Tile1. The count argument does not change which texture is
                    // chosen.
                    return LoadVarietyTile("Tile1", 7, TileCollision.Impassable);

                // Unknown tile type character
                default:
                    // Reports the character and its x, y position so a bad map cell can be
                    // located.
                    throw new NotSupportedException(String.Format("Unsupported tile type character '{0}' at position {1}, {2}.", tileType, x, y));
            }
        }

        /// <summary>
        /// Places a tomato at the pixel centre of its cell. Cell (3, 2) spans (96, 64) to (128,
        /// 96), so the tomato sits at (112, 80). The other ingredient, book and pan loaders below
        /// follow the same pattern, each with its own list.
        /// </summary>
        private Tile LoadTomatoTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            tomatoes.Add(new Tomato(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        /// <summary>
        /// Same placement as tomatoes, filling the pepper list.
        /// </summary>
        private Tile LoadPepperTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            peppers.Add(new Pepper(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        private Tile LoadMeatTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            meats.Add(new Meat(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        private Tile LoadOliveTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            olives.Add(new Olive(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        private Tile LoadDoughTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            doughes.Add(new Dough(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        private Tile LoadNoodleTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            noodles.Add(new Noodle(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        /// <summary>
        /// Books and pans enter their lists at load time, but only the 15-second checks in
        /// UpdateBook and UpdatePan make them shown.
        /// </summary>
        private Tile LoadBookTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            books.Add(new Book(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        private Tile LoadPanTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            pans.Add(new Pan(this, new Vector2(position.X, position.Y)));
            return new Tile(null, TileCollision.Passable);
        }

        /// <summary>
        /// Besides listing the stair, records its tile coordinates so the cell can later be made
        /// impassable. The cell itself starts out passable.
        /// </summary>
        private Tile LoadStairTile(int x, int y)
        {
            Point position = GetBounds(x, y).Center;
            Stair stair = new Stair(this, new Vector2(position.X, position.Y));
            stairs.Add(stair);
            Dictionary<int, int> stairCoords = new Dictionary<int, int>();
            stairCoords.Add(x, y);
            // Dictionary.Add throws on a duplicate key, but each stair is a new object, so each
            // one gets its own entry.
            stairLocations.Add(stair, stairCoords);
            return new Tile(null, TileCollision.Passable);
        }

        /// <summary>
        /// Enemies take their position from GetBottomCenter of the cell, while pickups use the
        /// cell's Center.
        /// </summary>
        private Tile LoadEnemyTile(int x, int y, string spriteSet)
        {
            Vector2 position = GetBounds(x, y).GetBottomCenter();
            enemies.Add(new Enemy(this, position, spriteSet));

            return new Tile(null, TileCollision.Passable);
        }

        /// <summary>
        /// Same placement as ground enemies. The sprite set name chooses the art.
        /// </summary>
        private Tile LoadFlyingEnemyTile(int x, int y, string spriteSet)
        {
            Vector2 position = GetBounds(x, y).GetBottomCenter();
            flyingenemies.Add(new FlyingEnemy(this, position, spriteSet));

            return new Tile(null, TileCollision.Passable);
        }


        public void Dispose()
        {
            // Unloads everything loaded through this level's ContentManager: textures, fonts,
            // songs and sounds. The box texture was made here, not loaded, so it is disposed apart.
            Content.Unload();
            if (myTexture != null) myTexture.Dispose();
        }

        /// <summary>
        /// Per-frame step. The current and previous keyboard states go to the player. The intro,
        /// time-out and death checks read the keyboard directly through Keyboard.GetState.
        /// </summary>
        public void Update(
            GameTime gameTime, KeyboardState keyboardState,
            KeyboardState prevState, DisplayOrientation orientation, SpriteBatch spriteBatch)
        {
            // While the intro is showing nothing else runs: the counter does not advance and no
            // entity moves.
            if (levelIndex == 0 && intro.stop == false)
            {
                // Pausing on every call keeps the constructor's track silent. When Space or the
                // Back button is pressed, song is played again from its beginning.
                MediaPlayer.Pause();
                if (GamePad.GetState(PlayerIndex.One).Buttons.Back == ButtonState.Pressed || Keyboard.GetState().IsKeyDown(Keys.Space))
                {
                    intro.stop = true;
                    MediaPlayer.Play(song);
                } 
            }
            else
            {
                // The counter freezes once lives reach zero, so a level lost before 60 seconds
                // never reaches the time-out.
                if (game.livesCounter != 0)
                {
                    levelTimeElapsed++;
                }
                // At 3600 counted calls (60 seconds) the time-out screen takes over Draw. Space
                // clears it and runs nt.Update, and Q exits the game. The rest of this update
                // still runs in the same call.
                if (levelTimeElapsed / 60 >= 60)
                {
                    MediaPlayer.Pause();
                    nt.stop = false;
                    if (Keyboard.GetState().IsKeyDown(Keys.Space))
                    {
                        nt.stop = true;
                        nt.Update(gameTime);
                    }
                    else if (Keyboard.GetState().IsKeyDown(Keys.Q)) game.ExitGame();
                }
                // Whole seconds above 40 and below 60 means counts 2460 through 3599. The flag
                // limits the switch to a single play.
                if (song2Played == false && levelIndex == 0)
                {
                    if (((levelTimeElapsed / 60) > 40) && ((levelTimeElapsed / 60) < 60))
                    {
                        MediaPlayer.Play(song2);
                        song2Played = true;
                    }
                }
                // Level 1 uses the same time window to switch to song4.
                if (song4Played == false && levelIndex == 1)
                {
                    if (((levelTimeElapsed / 60) > 40) && ((levelTimeElapsed / 60) < 60))
                    {
                        MediaPlayer.Play(song4);
                        song4Played = true;
                    }
                }

                // The player moves first, so pickups and enemy contacts test its new bounds.
                // UpdatePan runs after UpdateStairs, so stairs revealed by a pan become solid on
                // the next call.
                this.Player.Update(gameTime, keyboardState, prevState, orientation);
                UpdateTomatoes(gameTime, spriteBatch);
                UpdatePeppers(gameTime, spriteBatch);
                UpdateMeats(gameTime, spriteBatch);
                UpdateOlives(gameTime, spriteBatch);
                UpdateDough(gameTime, spriteBatch);
                UpdateNoodle(gameTime, spriteBatch);
                UpdateBook(gameTime, spriteBatch);
                UpdateStairs(gameTime, spriteBatch);

                UpdateEnemies(gameTime);
                UpdateFlyingEnemies(gameTime);
                UpdatePan(gameTime, spriteBatch);

                // The level is complete once every ingredient has been collected.
                int numOfTomato = 0;
                int numOfPepper = 0;
                int numOfMeat = 0;
                int numOfOlive = 0;
                int numOfDough = 0;
                int numOfNoodle = 0;
                int numItemsTotal = 0;
                // The total sums only the lists this level index counts, while the tallies below
                // count collected items in all six lists. On level 1 with two tomatoes, one noodle
                // and one meat the total is 4, and the fourth pickup makes the sums equal.
                if (levelIndex == 0)
                {
                    numItemsTotal = tomatoes.Count + peppers.Count + olives.Count + doughes.Count;
                } else if (levelIndex == 1)
                {
                    numItemsTotal = tomatoes.Count + noodles.Count + meats.Count;
                } else if (levelIndex == 2)
                {
                    numItemsTotal = tomatoes.Count + peppers.Count + meats.Count;
                }

                for (int i = 0; i < tomatoes.Count; i ++)
                {
                    if (tomatoes[i].collected)
                    {
                        numOfTomato++;
                    }
                }
                for (int i = 0; i < peppers.Count; i++)
                {
                    if (peppers[i].collected)
                    {
                        numOfPepper++;
                    }
                }

                for (int i = 0; i < meats.Count; i++)
                {
                    if (meats[i].collected)
                    {
                        numOfMeat++;
                    }
                }

                for (int i = 0; i < olives.Count; i++)
                {
                    if (olives[i].collected)
                    {
                        numOfOlive++;
                    }
                }

                for (int i = 0; i < doughes.Count; i++)
                {
                    if (doughes[i].collected)
                    {
                        numOfDough++;
                    }
                }

                for (int i = 0; i < noodles.Count; i++)
                {
                    if (noodles[i].collected)
                    {
                        numOfNoodle++;
                    }
                }


                // This is checked on every call, so once the sums match, OnExitReached runs on
                // each call after that. A level whose counted lists are empty, or an index other
                // than 0 to 2, matches on the first call.
                if ((numOfTomato + numOfPepper + numOfMeat + numOfOlive + numOfDough + numOfNoodle) == numItemsTotal)
                {
                    OnExitReached();
                }
            }
        }

        /// <summary>
        /// Runs each tomato's own update, hides uncollected ones at the time-out, and collects one
        /// when its bounding circle overlaps the player's rectangle. Hiding it on contact means the
        /// sound plays once, not again on later calls while the player stays inside the circle.
        /// </summary>
        private void UpdateTomatoes(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < tomatoes.Count; ++i)
            {
                Tomato tomato = tomatoes[i];

                tomato.Update(gameTime);
                // From 60 whole seconds on, tomatoes are hidden on the same call that shows the
                // time-out screen.
                if ((levelTimeElapsed / 60) >= 60)
                {
                    tomato.show = false;
                }
                // Check if the ingredient has been collected
                if (tomato.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                    
                    if (tomato.show == true)
                    {
                        itemCollected.Play();
                    }
                    tomato.show = false;
                    // This runs even once show is false, but only for a tomato not yet collected,
                    // so its points are added once.
                    if (!tomato.collected) OnTomatoCollected(tomato, this.Player, spriteBatch);

                }
            }
        }

        /// <summary>
        /// Same steps as UpdateTomatoes for peppers: hidden at 60 seconds, sound only while
        /// visible, and points added once through the collected flag.
        /// </summary>
        private void UpdatePeppers(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < peppers.Count; ++i)
            {
                Pepper pepper = peppers[i];

                pepper.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 60)
                {
                    pepper.show = false;
                }
                // Check if the ingredient has been collected
                if (pepper.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                  
                    if (pepper.show == true)
                    {
                        itemCollected.Play();
                    }
                    pepper.show = false;
                    if (!pepper.collected) OnPepperCollected(pepper, this.Player, spriteBatch);
                }
            }
        }

        /// <summary>
        /// Same steps as UpdateTomatoes, applied to meats.
        /// </summary>
        private void UpdateMeats(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < meats.Count; ++i)
            {
                Meat meat = meats[i];

                meat.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 60)
                {
                    meat.show = false;
                }
                // Check if the ingredient has been collected
                if (meat.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                   
                    if (meat.show == true)
                    {
                        itemCollected.Play();
                    }
                    meat.show = false;
                    if (!meat.collected) OnMeatCollected(meat, this.Player, spriteBatch);
                }
            }
        }

        /// <summary>
        /// Same steps as UpdateTomatoes, applied to olives.
        /// </summary>
        private void UpdateOlives(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < olives.Count; ++i)
            {
                Olive olive = olives[i];

                olive.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 60)
                {
                    olive.show = false;
                }
                // Check if the ingredient has been collected
                if (olive.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                   
                    if (olive.show == true)
                    {
                        itemCollected.Play();
                    }
                    olive.show = false;
                    if (!olive.collected) OnOliveCollected(olive, this.Player, spriteBatch);
                }
            }
        }

        /// <summary>
        /// Same steps as UpdateTomatoes, applied to dough.
        /// </summary>
        private void UpdateDough(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < doughes.Count; ++i)
            {
                Dough dough = doughes[i];

                dough.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 60)
                {
                    dough.show = false;
                }
                // Check if the ingredient has been collected
                if (dough.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                    
                    if (dough.show == true)
                    {
                        itemCollected.Play();
                    }
                    dough.show = false;
                    if (!dough.collected) OnDoughCollected(dough, this.Player, spriteBatch);
                }
            }
        }

        /// <summary>
        /// Same steps as UpdateTomatoes, applied to noodles.
        /// </summary>
        private void UpdateNoodle(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < noodles.Count; ++i)
            {
                Noodle noodle = noodles[i];

                noodle.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 60)
                {
                    noodle.show = false;
                }
                // Check if the ingredient has been collected
                if (noodle.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                   
                    if (noodle.show == true)
                    {
                        itemCollected.Play();
                    }
                    noodle.show = false;
                    if (!noodle.collected) OnNoodleCollected(noodle, this.Player, spriteBatch);
                }
            }
        }

        /// <summary>
        /// Books appear rather than vanish. From 15 whole seconds (900 counted calls), any book not
        /// yet collected is set shown again on every call.
        /// </summary>
        private void UpdateBook(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < books.Count; ++i)
            {
                Book book = books[i];

                book.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 15)
                {
                    if (!book.collected)
                    {
                        book.show = true;
                    }
                }
                // Check if the power-up has been collected
                if (book.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                   
                    if (book.show == true)
                    {
                        itemCollected.Play();
                    }
                    
                    // Called on every overlap, whether the book is shown or not. OnBookCollected
                    // acts only on a shown book, so touching a hidden one only keeps it hidden.
                    // The 15-second check can show it again while collected is still false.
                    OnBookCollected(book, this.Player, spriteBatch);

                }
            }
        }

        /// <summary>
        /// Same timing and pickup steps as books. A pan taken while shown reveals every stair.
        /// </summary>
        private void UpdatePan(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < pans.Count; ++i)
            {
                Pan pan = pans[i];

                pan.Update(gameTime);
                if ((levelTimeElapsed / 60) >= 15)
                {
                    if (!pan.collected)
                    {
                        pan.show = true;
                    }
                }

                // Check if the power-up has been collected
                if (pan.BoundingCircle.Intersects(this.Player.BoundingRectangle))
                {                    
                    if (pan.show == true)
                    {
                        itemCollected.Play();
                    }
                    OnPanCollected(pan, this.Player, spriteBatch);
                }
            }
        }

        /// <summary>
        /// On each call, every shown stair turns its recorded grid cell impassable. Setting the
        /// same value again on later calls changes nothing.
        /// </summary>
        private void UpdateStairs(GameTime gameTime, SpriteBatch spriteBatch)
        {
            for (int i = 0; i < stairs.Count; ++i)
            {
                Stair stair = stairs[i];
                if (stair.show == true)
                {
                    // The indexer would throw for a stair not in stairLocations. LoadStairTile
                    // adds every stair to both collections together.
                    Dictionary<int, int> stairCoord = stairLocations[stair];
                    foreach (KeyValuePair<int, int> kv in stairCoord)
                    {
                        tiles[kv.Key, kv.Value].Collision = TileCollision.Impassable;
                    }
                }
            }
        }



        /// <summary>
        /// Rebuilds the attack sprite at the bottom centre of the cell given by playerPosX and
        /// playerPosY, and moves the respawn point there too. The returned impassable, untextured
        /// tile is not placed in the grid here.
        /// </summary>
        public Tile LoadAttackTile()
        {
            if (this.AttackTileSprite != null) attackTileSprite = null;

            start = GetBounds(playerPosX, playerPosY).GetBottomCenter();
            attackTileSprite = new AttackTileSprite(this, start);

            return new Tile(null, TileCollision.Impassable);
        }

        /// <summary>
        /// Ingredient handlers set the HUD flag for their kind, mark the item collected and add its
        /// PointValue to score. The update loops call them only for items not yet collected, so an
        /// item scores once.
        /// </summary>
        private void OnTomatoCollected(Tomato t, Player collectedBy, SpriteBatch spriteBatch)
        {  
            tomatoCollected = true;

            t.collected = true;
            score += t.PointValue; 
        }

        private void OnPepperCollected(Pepper p, Player collectedBy, SpriteBatch spriteBatch)
        {
            pepperCollected = true;
            p.collected = true;

            score += p.PointValue;
        }

        private void OnMeatCollected(Meat m, Player collectedBy, SpriteBatch spriteBatch)
        {
            meatCollected = true;
            m.collected = true;

            score += m.PointValue;
        }

        private void OnOliveCollected(Olive o, Player collectedBy, SpriteBatch spriteBatch)
        {
            oliveCollected = true;
            o.collected = true;

            score += o.PointValue;
        }

        private void OnDoughCollected(Dough d, Player collectedBy, SpriteBatch spriteBatch)
        {
            doughCollected = true;
            d.collected = true;

            score += d.PointValue;
        }

        private void OnNoodleCollected(Noodle n, Player collectedBy, SpriteBatch spriteBatch)
        {
            noodleCollected = true;
            n.collected = true;

            score += n.PointValue;
        }

        /// <summary>
        /// Only a shown book counts. It is marked collected, which stops the 15-second check from
        /// showing it again, and the player's MoveAcceleration and JumpLaunchVelocity are
        /// overwritten with fixed values.
        /// </summary>
        private void OnBookCollected(Book b, Player collectedBy, SpriteBatch spriteBatch)
        {
            if (b.show)
            {
                b.collected = true;
                // Sets the player to a jump boost state and a speed boost state
                collectedBy.MoveAcceleration = 30000.0f;
                collectedBy.JumpLaunchVelocity = -8000.0f;
            }
            // The book is hidden whether or not this contact counted.
            b.show = false;
        }

        /// <summary>
        /// A shown pan is marked collected and reveals every stair at once. UpdateStairs then
        /// blocks their cells, starting on the next call.
        /// </summary>
        private void OnPanCollected(Pan p, Player collectedBy, SpriteBatch spriteBatch)
        {
            if (p.show)
            {
                p.collected = true;
                foreach (Stair s in stairs)
                {
                    s.show = true;
                }
            }
            p.show = false;
        }

        /// <summary>
        /// Called when the player reaches the level's exit.
        /// </summary>
        private void OnExitReached()
        {
            // All three level branches do the same work: pause the music and play the ring while
            // the counter is under 60. ringSoundTimeElapsed / 60 uses integer division, so it is 0
            // for counts 0 to 59 and passes the test against 0.5. At count 60 it becomes 1 and the
            // ring stops.
            if (levelIndex == 0)
            {
                MediaPlayer.Pause();
                if ((ringSoundTimeElapsed / 60) < 0.5)
                {
                    ringSoundTimeElapsed++;
                    // Any exception from playing the ring is caught and dropped, so reachedExit
                    // below is still set.
                    try
                    {
                        // SoundEffect.Play arguments are volume 0.009 on the 0 to 1 scale, no
                        // pitch change and a centred pan.
                        ring.Play(0.009f, 0.0f, 0.0f);
                    }
                    catch (Exception)
                    {
                        
                    }
                }
                
            }
            if (levelIndex == 1)
            {
                MediaPlayer.Pause();
                if ((ringSoundTimeElapsed / 60) < 0.5)
                {
                    ringSoundTimeElapsed++;
                    try
                    {
                        ring.Play(0.009f, 0.0f, 0.0f);
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            if (levelIndex == 2)
            {
                MediaPlayer.Pause();
                if ((ringSoundTimeElapsed / 60) < 0.5)
                {
                    ringSoundTimeElapsed++;
                    try
                    {
                        ring.Play(0.009f, 0.0f, 0.0f);
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            // Set for every level index, including those with no branch above, and again on every
            // call once the sums match.
            reachedExit = true;
            
        }


        /// <summary>
        /// Draws one of three views: the intro on level 0 until it is dismissed, the time-out
        /// screen whenever nt.stop is false, or else the play view. The play view draws the HUDs
        /// and tiles first, and the player and death screen last.
        /// </summary>
        public void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            if (levelIndex == 0 && !intro.stop)
            {
                intro.Draw(hudFont, spriteBatch);
            } else
            {

                // The time-out check comes before the play view. Once Update clears nt.stop,
                // nothing of the level is drawn until Space sets it again.
                if (nt.stop == false)
                {
                    nt.Draw(hudFont, spriteBatch);

                }
                else
                {

                    DrawHud(spriteBatch);

                    DrawHud2(spriteBatch);

                    DrawTiles(spriteBatch);

                    foreach (Tomato tomato in tomatoes)
                        tomato.Draw(gameTime, spriteBatch);

                    foreach (Pepper pepper in peppers)
                        pepper.Draw(gameTime, spriteBatch);

                    foreach (Meat meat in meats)
                        meat.Draw(gameTime, spriteBatch);

                    foreach (Olive olive in olives)
                        olive.Draw(gameTime, spriteBatch);

                    foreach (Dough dough in doughes)
                        dough.Draw(gameTime, spriteBatch);

                    foreach (Noodle noodle in noodles)
                        noodle.Draw(gameTime, spriteBatch);

                    foreach (Enemy enemy in enemies)
                        enemy.Draw(gameTime, spriteBatch);

                    foreach (FlyingEnemy flyingenemy in flyingenemies)
                        flyingenemy.Draw(gameTime, spriteBatch);

                    foreach (Book book in books)
                        book.Draw(gameTime, spriteBatch);

                    foreach (Pan pan in pans)
                        pan.Draw(gameTime, spriteBatch);

                    foreach (Stair stair in stairs)
                        stair.Draw(gameTime, spriteBatch);


                    // A 1×1 texture, made on the first draw and kept, is stretched over each
                    // rectangle. Its texel is multiplied by the SandyBrown tint, so the boxes come
                    // out darker than SandyBrown.
                    if (myTexture == null)
                    {
                        myTexture = new Texture2D(spriteBatch.GraphicsDevice, 1, 1);
                        myTexture.SetData(new[] { Color.DarkSlateGray });
                    }

                    // Hint boxes are fixed pixel rectangles behind the text. On level 0 the first
                    // box starts at (290, 150), 10 pixels left of the text at x 300. It is 90
                    // tall, covering the lines at y 150 and 200.
                    if (levelIndex == 0)
                    {
                        spriteBatch.Draw(myTexture, new Rectangle(290, 150, 630, 90), Color.SandyBrown);
                        spriteBatch.Draw(myTexture, new Rectangle(440, 250, 800, 40), Color.SandyBrown);
                        DrawShadowedString(hudFont, "Press WAD to jump & move left and right", new Vector2(300, 150), Color.White);
                        DrawShadowedString(hudFont, "Collect all ingredients before they disappear", new Vector2(300, 200), Color.White);
                        DrawShadowedString(hudFont, "Powerups will randomly appear, you may find them useful", new Vector2(450, 250), Color.White);
                    
                    } else if (levelIndex == 1)
                    {
                        // Level 1 gets a single hint; level 2 and other indices get none.
                        spriteBatch.Draw(myTexture, new Rectangle(290, 150, 420, 40), Color.SandyBrown);
                        DrawShadowedString(hudFont, "Jump on enemies to kill them", new Vector2(300, 150), Color.White);
                    }

                    // The player is drawn after tiles, items and enemies, and ds is drawn after
                    // everything else.
                    this.Player.Draw(gameTime, spriteBatch);
                    ds.Draw(hudFont, spriteBatch);

                }
               
            }

        }

        /// <summary>
        /// Draws the text twice at scale 2: a black copy offset 3 pixels right and down, then the
        /// coloured copy on top, which gives a drop shadow. It draws through the constructor's
        /// batch, so that batch must be the one begun when Draw runs.
        /// </summary>
        private void DrawShadowedString(SpriteFont font, string value, Vector2 position, Color color)
        {
            _spriteBatch.DrawString(font, value, position + new Vector2(3.0f, 3.0f), Color.Black, 0, new Vector2(), 2, SpriteEffects.None, 0);
            _spriteBatch.DrawString(font, value, position, color, 0, new Vector2(), 2, SpriteEffects.None, 0);
        }

        /// <summary>
        /// Draws three hearts starting at x 1100, spaced 50 pixels apart, two label heights below
        /// the title-safe top. A heart is white while the lives count reaches its rank and black
        /// otherwise. With livesCounter 2 the first heart is black and the next two are white; with
        /// 0 all three are black.
        /// </summary>
        private void DrawHud2(SpriteBatch spriteBatch)
        {
            Rectangle titleSafeArea = _graphics.GraphicsDevice.Viewport.TitleSafeArea;
            Vector2 hudLocation = new Vector2(1100, titleSafeArea.Y);
            Vector2 center = new Vector2(640.0f, 360.0f);
            
            string life = "";

            

            // Measure hudFont measure string y to get sufficient Y parameter distance
            float hudLabelHeight = hudFont.MeasureString(life).Y;



            if (game.livesCounter == 3)
            {
                DrawHeartHud(this.heart, hudLocation + new Vector2(0.0f, hudLabelHeight * 2), Color.White, center, spriteBatch);
            }
            else
            {
                DrawHeartHud(this.heart, hudLocation + new Vector2(0.0f, hudLabelHeight * 2), Color.Black, center, spriteBatch);
            }
            if (game.livesCounter >= 2)
            {
                DrawHeartHud(this.heart, hudLocation + new Vector2(50.0f, hudLabelHeight * 2), Color.White, center, spriteBatch);
            }
            else
            {
                DrawHeartHud(this.heart, hudLocation + new Vector2(50.0f, hudLabelHeight * 2), Color.Black, center, spriteBatch);
            }
            if (game.livesCounter >= 1)
            {
                DrawHeartHud(this.heart, hudLocation + new Vector2(100.0f, hudLabelHeight * 2), Color.White, center, spriteBatch);
            }
            else
            {
                DrawHeartHud(this.heart, hudLocation + new Vector2(100.0f, hudLabelHeight * 2), Color.Black, center, spriteBatch);
            }
        }


        /// <summary>
        /// The origin (0, -25) is given in texture pixels and scales with the sprite. At scale 0.3
        /// each heart is drawn 7.5 pixels below position.
        /// </summary>
        private void DrawHeartHud(Texture2D texture, Vector2 position, Color color, Vector2 center, SpriteBatch spriteBatch)
        {
            spriteBatch.Draw(texture, position, null, color, 0.0f, new Vector2(0.0f, -25.0f), 0.3f, SpriteEffects.None, 0.0f);
        }

        /// <summary>
        /// Draws a row of ingredient icons from the title-safe top-left, one for each kind the
        /// level placed at least once. Tinted Color.Black an icon shows as a silhouette; once its
        /// kind's flag is set, Color.White draws it in its own colours.
        /// </summary>
        private void DrawHud(SpriteBatch spriteBatch)
        {

            Rectangle titleSafeArea = _graphics.GraphicsDevice.Viewport.TitleSafeArea;
            Vector2 hudLocation = new Vector2(titleSafeArea.X, titleSafeArea.Y);
            Vector2 center = new Vector2(640.0f, 360.0f);
            string life = "";
            // Measure hudFont measure string y to get sufficient Y parameter distance
            float hudLabelHeight = hudFont.MeasureString(life).Y;

            if (tomatoes.Count != 0 && !tomatoCollected)
            {
                DrawIngredHud(tomatoIngred, hudLocation + new Vector2(0.00f, hudLabelHeight * 2), Color.Black, center, spriteBatch, 0.5f);
            }
            else if (tomatoes.Count != 0)
            {
                DrawIngredHud(tomatoIngred, hudLocation + new Vector2(0.00f, hudLabelHeight * 2), Color.White, center, spriteBatch, 0.5f);
            }

            if (peppers.Count != 0 && !pepperCollected)
            {
                DrawIngredHud(pepperIngred, hudLocation + new Vector2(60.00f, hudLabelHeight * 2), Color.Black, center, spriteBatch, 0.5f);
            }
            else if (peppers.Count != 0)
            {
                DrawIngredHud(pepperIngred, hudLocation + new Vector2(60.00f, hudLabelHeight * 2), Color.White, center, spriteBatch, 0.5f);
            }

            if (meats.Count != 0 && !meatCollected)
            {
                DrawIngredHud(meatIngred, hudLocation + new Vector2(120.00f, hudLabelHeight * 2), Color.Black, center, spriteBatch, 0.50f);
            }
            else if (meats.Count != 0)
            {
                DrawIngredHud(meatIngred, hudLocation + new Vector2(120.00f, hudLabelHeight * 2), Color.White, center, spriteBatch, 0.50f);
            }

            // Olive uses the same x offset, 120, as meat, so a level with both draws them in one
            // spot. Noodle uses a fixed (60, 40) offset instead of the label height.
            if (olives.Count != 0 && !oliveCollected)
            {
                DrawIngredHud(oliveIngred, hudLocation + new Vector2(120.00f, hudLabelHeight * 2), Color.Black, center, spriteBatch, 0.5f);
            }
            else if (olives.Count != 0)
            {
                DrawIngredHud(oliveIngred, hudLocation + new Vector2(120.00f, hudLabelHeight * 2), Color.White, center, spriteBatch, 0.50f);
            }

            if (doughes.Count != 0 && !doughCollected)
            {
                // Dough is drawn at scale 0.2 rather than 0.5, so the origin shift moves it 5
                // pixels down instead of 12.5.
                DrawIngredHud(doughIngred, hudLocation + new Vector2(180.00f, hudLabelHeight * 2), Color.Black, center, spriteBatch, 0.20f);
            }
            else if (doughes.Count != 0)
            {
                DrawIngredHud(doughIngred, hudLocation + new Vector2(180.00f, hudLabelHeight * 2), Color.White, center, spriteBatch, 0.20f);
            }

            if (noodles.Count != 0 && !noodleCollected)
            {
                DrawIngredHud(noodleIngred, hudLocation + new Vector2(60.00f, 40.00f), Color.Black, center, spriteBatch, 0.20f);
            }
            else if (noodles.Count != 0)
            {
                DrawIngredHud(noodleIngred, hudLocation + new Vector2(60.00f, 40.00f), Color.White, center, spriteBatch, 0.20f);
            }
        }

        /// <summary>
        /// Same origin shift as the hearts: 25 × scale pixels down, for example 12.5 pixels at
        /// scale 0.5.
        /// </summary>
        private void DrawIngredHud(Texture2D texture, Vector2 position, Color color, Vector2 center, SpriteBatch spriteBatch, float scale)
        {
            spriteBatch.Draw(texture, position, null, color, 0.0f, new Vector2(0.0f, -25.0f), scale, SpriteEffects.None, 0.0f);
        }

        /// <summary>
        /// Draws every visible tile of the level.
        /// </summary>
        private void DrawTiles(SpriteBatch spriteBatch)
        {
            for (int y = 0; y < Height; ++y)
            {
                for (int x = 0; x < Width; ++x)
                {
                    // If there is a visible tile in that position
                    Texture2D texture = tiles[x, y].Texture;
                    if (texture != null)
                    {
                        // Draw it in screen space.
                        Vector2 position = new Vector2(x, y) * Tile.Size;
                        // Cells with a null texture, such as '.', 'I' and object cells, were
                        // skipped above. The others are drawn untinted at (x, y) × Tile.Size.
                        spriteBatch.Draw(texture, position, Color.White);
                    }
                }
            }
        }


        /// <summary>
        /// Resolves contact between each living flying enemy and the player, updates the enemy,
        /// then checks for zero lives. Contact is a stomp when the enemy is within its own width
        /// horizontally, its Y exceeds the player's Y by more than 5 but less than the player's
        /// height, and the player is moving down. Any other contact costs a life.
        /// </summary>
        private void UpdateFlyingEnemies(GameTime gameTime)
        {
            foreach (FlyingEnemy enemy in flyingenemies)
            {
                if (enemy.alive && enemy.BoundingRectangle.Intersects(this.Player.BoundingRectangle))
                {
                    // Kill the enemy
                    if ((Math.Abs(enemy.Position.X - player.Position.X)) < (enemy.BoundingRectangle.Width) &&
                        (enemy.Position.Y - player.Position.Y) < (this.Player.BoundingRectangle.Height) &&
                        (enemy.Position.Y - player.Position.Y) > 5.0f &&
                        player.Velocity.Y > 0.0f)
                    {
                        // The outer test already required alive, so the quack always plays here.
                        // Clearing alive makes later calls skip this enemy's contact test.
                        if (enemy.alive == true)
                        {
                            quack.Play();
                        }
                       
                        enemy.alive = false;
                    }
                    else
                    {
                        // hurt plays only while there is a life to lose, so contact after lives
                        // are gone makes no hurt sound.
                        if (game.livesCounter > 0) hurt.Play();
                        // Player Dies
                        player.Reset(start);
                        // The reset to the start comes first and the decrement follows, stopping at
                        // zero. The count is taken from Game1, so it carries across levels.
                        game.livesCounter = Math.Max(0, game.livesCounter - 1);

                        if (!(game.livesCounter > 0))
                        {
                            MediaPlayer.Pause();
                            fail.Play();
                        }



                    }

                }
                enemy.Update(gameTime);
                // This check sits inside the loop, so it repeats for each enemy and never runs
                // when the list is empty. UpdateEnemies has the same check. Space hides the death
                // screen and runs ds.Update, and Q exits the game.
                if (game.livesCounter == 0)
                {
                    MediaPlayer.Pause();
                    ds.stop = false;
                    if (Keyboard.GetState().IsKeyDown(Keys.Space))
                    {
                        ds.stop = true;
                        ds.Update(gameTime);
                    }
                    else if (Keyboard.GetState().IsKeyDown(Keys.Q)) game.ExitGame();
                }

            }
        }

        /// <summary>
        /// Ground-enemy version of UpdateFlyingEnemies with the same rules. Example: an enemy at Y
        /// 300 and the player at Y 280 give a gap of 20, which is above 5. A falling player taller
        /// than 20 then kills the enemy. At player Y 298 the gap of 2 fails the test and the player
        /// is hurt.
        /// </summary>
        private void UpdateEnemies(GameTime gameTime)
        {
            foreach (Enemy enemy in enemies)
            {
                if (enemy.alive && enemy.BoundingRectangle.Intersects(this.Player.BoundingRectangle))
                {
                    // Kill the enemy
                    if ((Math.Abs(enemy.Position.X - player.Position.X)) < (enemy.BoundingRectangle.Width) &&
                        (enemy.Position.Y - player.Position.Y) < (this.Player.BoundingRectangle.Height) &&
                        (enemy.Position.Y - player.Position.Y) > 5.0f &&
                        player.Velocity.Y > 0.0f)
                    {
                        if (enemy.alive == true)
                        {
                            quack.Play();
                        }
                        
                        enemy.alive = false;
                    }
                    else
                    {
                        if (game.livesCounter > 0) hurt.Play();
                        // Player Dies
                        player.Reset(start);
                        // With lives at 1 this hit leaves 0. The fail sound below then plays right
                        // after hurt, and the zero-lives check after enemy.Update shows the death
                        // screen on this same call.
                        game.livesCounter = Math.Max(0, game.livesCounter - 1);

                        if (!(game.livesCounter > 0))
                        {
                            MediaPlayer.Pause();
                            fail.Play();
                        }


                        
                    }

                }
                enemy.Update(gameTime);
                if (game.livesCounter == 0)
                {
                    MediaPlayer.Pause();
                    ds.stop = false;
                    if (Keyboard.GetState().IsKeyDown(Keys.Space))
                    {
                        ds.stop = true;
                        ds.Update(gameTime);
                    } else if (Keyboard.GetState().IsKeyDown(Keys.Q)) game.ExitGame();
                }
                
            }
        }

        /// <summary>
        /// Width of level measured in tiles.
        /// </summary>
        public int Width
        {
            get { return tiles.GetLength(0); }
        }

        /// <summary>
        /// Height of the level measured in tiles.
        /// </summary>
        public int Height
        {
            get { return tiles.GetLength(1); }
        }

        /// <summary>
        /// Cells are fixed 32-pixel squares, so cell (3, 2) is the rectangle at (96, 64), 32 × 32
        /// in size. Every loader and LoadAttackTile use this to turn tile coordinates into pixels.
        /// </summary>
        public Rectangle GetBounds(int x, int y)
        {
            return new Rectangle(x * 32, y * 32, 32, 32);
        }

        /// <summary>
        /// Outside the grid, columns left of 0 or at Width and beyond act as walls, while rows
        /// above the top or below the bottom are open. So GetCollision(-1, 5) is Impassable and
        /// GetCollision(5, -1) is Passable. Inside the grid, the stored tile decides.
        /// </summary>
        public TileCollision GetCollision(int x, int y)
        {
            if (x < 0)
            {
                return TileCollision.Impassable;
            }
            else if (x >= Width)
            {
                return TileCollision.Impassable;
            }
            else if (y < 0 || y >= Height)
            {
                return TileCollision.Passable;
            } else
            {
                return tiles[x, y].Collision;
            }
        }
        /// <summary>
        /// Only one 'X' cell is allowed, and a second one throws. The exit cell is passable and
        /// uses the Tiles/exit texture.
        /// </summary>
        private Tile LoadExitTile(int x, int y)
        {
            if (exit != InvalidPosition)
                throw new NotSupportedException("A level may only have one exit.");

            exit = GetBounds(x, y).Center;

            return LoadTile("exit", TileCollision.Passable);
        }

        /// <summary>
        /// Textures load through this level's content manager, which caches by asset name. Many
        /// cells of one kind therefore share a texture, and Dispose unloads them together.
        /// </summary>
        private Tile LoadTile(string name, TileCollision collision)
        {
            return new Tile(Content.Load<Texture2D>("Tiles/" + name), collision);
        }

        /// <summary>
        /// Only one '1' cell is allowed. The player is created here during LoadTiles, which is why
        /// LoadTiles can check Player for null after reading the grid.
        /// </summary>
        private Tile LoadStartTile(int x, int y)
        {
            if (Player != null)
                throw new NotSupportedException("A level may only have one starting point.");

            start = GetBounds(x, y).GetBottomCenter();
            player = new Player(this, start);
            playerPosX = x;
            playerPosY = y;
            return new Tile(null, TileCollision.Passable);
        }

        /// <summary>
        /// Always loads baseName itself, so every '#' cell shares Tiles/Tile1.
        /// </summary>
        private Tile LoadVarietyTile(string baseName, int variationCount, TileCollision collision)
        {
            // Load a single variation.
            return LoadTile(baseName, collision);
        }
    }
}
