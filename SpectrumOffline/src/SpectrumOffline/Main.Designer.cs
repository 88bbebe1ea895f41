namespace SpectrumOffline
{
    partial class Main
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Main));
            this.lbl_u = new System.Windows.Forms.Label();
            this.u = new System.Windows.Forms.Label();
            this.lbl_uv = new System.Windows.Forms.Label();
            this.uv = new System.Windows.Forms.Label();
            this.lbl_lt = new System.Windows.Forms.Label();
            this.lt = new System.Windows.Forms.Label();
            this.lbl_lr_out = new System.Windows.Forms.Label();
            this.lr_out = new System.Windows.Forms.Label();
            this.lbl_lr_in = new System.Windows.Forms.Label();
            this.lr_in = new System.Windows.Forms.Label();
            this.lbl_et = new System.Windows.Forms.Label();
            this.et = new System.Windows.Forms.Label();
            this.lbl_er = new System.Windows.Forms.Label();
            this.er = new System.Windows.Forms.Label();
            this.lbl_ea = new System.Windows.Forms.Label();
            this.ea = new System.Windows.Forms.Label();
            this.lbl_g = new System.Windows.Forms.Label();
            this.g = new System.Windows.Forms.Label();
            this.lbl_t_sc = new System.Windows.Forms.Label();
            this.t_sc = new System.Windows.Forms.Label();
            this.lbl_s_sc = new System.Windows.Forms.Label();
            this.s_sc = new System.Windows.Forms.Label();
            this.lbl_rs = new System.Windows.Forms.Label();
            this.rs = new System.Windows.Forms.Label();
            this.lbl_product_code = new System.Windows.Forms.Label();
            this.product_code = new System.Windows.Forms.Label();
            this.lbl_performance_code = new System.Windows.Forms.Label();
            this.performance_code = new System.Windows.Forms.Label();
            this.lbl_sound_insulation = new System.Windows.Forms.Label();
            this.sound_insulation = new System.Windows.Forms.Label();
            this.lbl_bullet_resistance = new System.Windows.Forms.Label();
            this.bullet_resistance = new System.Windows.Forms.Label();
            this.lbl_burglar_resistance = new System.Windows.Forms.Label();
            this.burglar_resistance = new System.Windows.Forms.Label();
            this.lbl_explosion_resistance = new System.Windows.Forms.Label();
            this.explosion_resistance = new System.Windows.Forms.Label();
            this.lbl_external_fire_performance = new System.Windows.Forms.Label();
            this.external_fire_performance = new System.Windows.Forms.Label();
            this.lbl_load_resistance = new System.Windows.Forms.Label();
            this.load_resistance = new System.Windows.Forms.Label();
            this.lbl_pendulum_body_impact_resistance = new System.Windows.Forms.Label();
            this.pendulum_body_impact_resistance = new System.Windows.Forms.Label();
            this.lbl_reaction_to_fire = new System.Windows.Forms.Label();
            this.reaction_to_fire = new System.Windows.Forms.Label();
            this.lbl_resistance_to_fire = new System.Windows.Forms.Label();
            this.resistance_to_fire = new System.Windows.Forms.Label();
            this.lbl_temperature_change_differential_resistance = new System.Windows.Forms.Label();
            this.temperature_change_differential_resistance = new System.Windows.Forms.Label();
            this.lbl_thickness = new System.Windows.Forms.Label();
            this.thickness = new System.Windows.Forms.Label();
            this.lbl_weight = new System.Windows.Forms.Label();
            this.weight = new System.Windows.Forms.Label();
            this.top_left = new System.Windows.Forms.Label();
            this.arrow_light = new System.Windows.Forms.Label();
            this.bot_left = new System.Windows.Forms.Label();
            this.arrow_energy = new System.Windows.Forms.Label();
            this.top_right = new System.Windows.Forms.Label();
            this.bot_right = new System.Windows.Forms.Label();
            this.container = new System.Windows.Forms.Panel();
            this.outer = new System.Windows.Forms.Panel();
            this.warning = new System.Windows.Forms.Label();
            this.comment = new System.Windows.Forms.Label();
            this.btn_noise_control = new System.Windows.Forms.Button();
            this.btn_saved_signatures = new System.Windows.Forms.Button();
            this.btn_save = new System.Windows.Forms.Button();
            this.btn_comment = new System.Windows.Forms.Button();
            this.outer.SuspendLayout();
            this.SuspendLayout();
            // 
            // lbl_u
            // 
            this.lbl_u.Location = new System.Drawing.Point(12, 12);
            this.lbl_u.Name = "lbl_u";
            this.lbl_u.Size = new System.Drawing.Size(170, 13);
            this.lbl_u.TabIndex = 0;
            this.lbl_u.Text = "U value (W/m²K)";
            // 
            // u
            // 
            this.u.Location = new System.Drawing.Point(190, 12);
            this.u.Name = "u";
            this.u.Size = new System.Drawing.Size(110, 13);
            this.u.TabIndex = 1;
            // 
            // lbl_uv
            // 
            this.lbl_uv.Location = new System.Drawing.Point(12, 32);
            this.lbl_uv.Name = "lbl_uv";
            this.lbl_uv.Size = new System.Drawing.Size(170, 13);
            this.lbl_uv.TabIndex = 2;
            this.lbl_uv.Text = "UV transmission (%)";
            // 
            // uv
            // 
            this.uv.Location = new System.Drawing.Point(190, 32);
            this.uv.Name = "uv";
            this.uv.Size = new System.Drawing.Size(110, 13);
            this.uv.TabIndex = 3;
            // 
            // lbl_lt
            // 
            this.lbl_lt.Location = new System.Drawing.Point(12, 52);
            this.lbl_lt.Name = "lbl_lt";
            this.lbl_lt.Size = new System.Drawing.Size(170, 13);
            this.lbl_lt.TabIndex = 4;
            this.lbl_lt.Text = "Light transmission (%)";
            // 
            // lt
            // 
            this.lt.Location = new System.Drawing.Point(190, 52);
            this.lt.Name = "lt";
            this.lt.Size = new System.Drawing.Size(110, 13);
            this.lt.TabIndex = 5;
            // 
            // lbl_lr_out
            // 
            this.lbl_lr_out.Location = new System.Drawing.Point(12, 72);
            this.lbl_lr_out.Name = "lbl_lr_out";
            this.lbl_lr_out.Size = new System.Drawing.Size(170, 13);
            this.lbl_lr_out.TabIndex = 6;
            this.lbl_lr_out.Text = "Light reflection out (%)";
            // 
            // lr_out
            // 
            this.lr_out.Location = new System.Drawing.Point(190, 72);
            this.lr_out.Name = "lr_out";
            this.lr_out.Size = new System.Drawing.Size(110, 13);
            this.lr_out.TabIndex = 7;
            // 
            // lbl_lr_in
            // 
            this.lbl_lr_in.Location = new System.Drawing.Point(12, 92);
            this.lbl_lr_in.Name = "lbl_lr_in";
            this.lbl_lr_in.Size = new System.Drawing.Size(170, 13);
            this.lbl_lr_in.TabIndex = 8;
            this.lbl_lr_in.Text = "Light reflection in (%)";
            // 
            // lr_in
            // 
            this.lr_in.Location = new System.Drawing.Point(190, 92);
            this.lr_in.Name = "lr_in";
            this.lr_in.Size = new System.Drawing.Size(110, 13);
            this.lr_in.TabIndex = 9;
            // 
            // lbl_et
            // 
            this.lbl_et.Location = new System.Drawing.Point(12, 112);
            this.lbl_et.Name = "lbl_et";
            this.lbl_et.Size = new System.Drawing.Size(170, 13);
            this.lbl_et.TabIndex = 10;
            this.lbl_et.Text = "Energy transmission (%)";
            // 
            // et
            // 
            this.et.Location = new System.Drawing.Point(190, 112);
            this.et.Name = "et";
            this.et.Size = new System.Drawing.Size(110, 13);
            this.et.TabIndex = 11;
            // 
            // lbl_er
            // 
            this.lbl_er.Location = new System.Drawing.Point(12, 132);
            this.lbl_er.Name = "lbl_er";
            this.lbl_er.Size = new System.Drawing.Size(170, 13);
            this.lbl_er.TabIndex = 12;
            this.lbl_er.Text = "Energy reflection (%)";
            // 
            // er
            // 
            this.er.Location = new System.Drawing.Point(190, 132);
            this.er.Name = "er";
            this.er.Size = new System.Drawing.Size(110, 13);
            this.er.TabIndex = 13;
            // 
            // lbl_ea
            // 
            this.lbl_ea.Location = new System.Drawing.Point(12, 152);
            this.lbl_ea.Name = "lbl_ea";
            this.lbl_ea.Size = new System.Drawing.Size(170, 13);
            this.lbl_ea.TabIndex = 14;
            this.lbl_ea.Text = "Energy absorption (%)";
            // 
            // ea
            // 
            this.ea.Location = new System.Drawing.Point(190, 152);
            this.ea.Name = "ea";
            this.ea.Size = new System.Drawing.Size(110, 13);
            this.ea.TabIndex = 15;
            // 
            // lbl_g
            // 
            this.lbl_g.Location = new System.Drawing.Point(12, 172);
            this.lbl_g.Name = "lbl_g";
            this.lbl_g.Size = new System.Drawing.Size(170, 13);
            this.lbl_g.TabIndex = 16;
            this.lbl_g.Text = "Solar factor g";
            // 
            // g
            // 
            this.g.Location = new System.Drawing.Point(190, 172);
            this.g.Name = "g";
            this.g.Size = new System.Drawing.Size(110, 13);
            this.g.TabIndex = 17;
            // 
            // lbl_t_sc
            // 
            this.lbl_t_sc.Location = new System.Drawing.Point(12, 192);
            this.lbl_t_sc.Name = "lbl_t_sc";
            this.lbl_t_sc.Size = new System.Drawing.Size(170, 13);
            this.lbl_t_sc.TabIndex = 18;
            this.lbl_t_sc.Text = "Total shading coefficient";
            // 
            // t_sc
            // 
            this.t_sc.Location = new System.Drawing.Point(190, 192);
            this.t_sc.Name = "t_sc";
            this.t_sc.Size = new System.Drawing.Size(110, 13);
            this.t_sc.TabIndex = 19;
            // 
            // lbl_s_sc
            // 
            this.lbl_s_sc.Location = new System.Drawing.Point(12, 212);
            this.lbl_s_sc.Name = "lbl_s_sc";
            this.lbl_s_sc.Size = new System.Drawing.Size(170, 13);
            this.lbl_s_sc.TabIndex = 20;
            this.lbl_s_sc.Text = "Shortwave shading coefficient";
            // 
            // s_sc
            // 
            this.s_sc.Location = new System.Drawing.Point(190, 212);
            this.s_sc.Name = "s_sc";
            this.s_sc.Size = new System.Drawing.Size(110, 13);
            this.s_sc.TabIndex = 21;
            // 
            // lbl_rs
            // 
            this.lbl_rs.Location = new System.Drawing.Point(12, 232);
            this.lbl_rs.Name = "lbl_rs";
            this.lbl_rs.Size = new System.Drawing.Size(170, 13);
            this.lbl_rs.TabIndex = 22;
            this.lbl_rs.Text = "Colour rendering Ra";
            // 
            // rs
            // 
            this.rs.Location = new System.Drawing.Point(190, 232);
            this.rs.Name = "rs";
            this.rs.Size = new System.Drawing.Size(110, 13);
            this.rs.TabIndex = 23;
            // 
            // lbl_product_code
            // 
            this.lbl_product_code.Location = new System.Drawing.Point(12, 252);
            this.lbl_product_code.Name = "lbl_product_code";
            this.lbl_product_code.Size = new System.Drawing.Size(170, 13);
            this.lbl_product_code.TabIndex = 24;
            this.lbl_product_code.Text = "Product code";
            // 
            // product_code
            // 
            this.product_code.Location = new System.Drawing.Point(190, 252);
            this.product_code.Name = "product_code";
            this.product_code.Size = new System.Drawing.Size(110, 13);
            this.product_code.TabIndex = 25;
            // 
            // lbl_performance_code
            // 
            this.lbl_performance_code.Location = new System.Drawing.Point(12, 272);
            this.lbl_performance_code.Name = "lbl_performance_code";
            this.lbl_performance_code.Size = new System.Drawing.Size(170, 13);
            this.lbl_performance_code.TabIndex = 26;
            this.lbl_performance_code.Text = "Performance code";
            // 
            // performance_code
            // 
            this.performance_code.Location = new System.Drawing.Point(190, 272);
            this.performance_code.Name = "performance_code";
            this.performance_code.Size = new System.Drawing.Size(110, 13);
            this.performance_code.TabIndex = 27;
            // 
            // lbl_sound_insulation
            // 
            this.lbl_sound_insulation.Location = new System.Drawing.Point(320, 12);
            this.lbl_sound_insulation.Name = "lbl_sound_insulation";
            this.lbl_sound_insulation.Size = new System.Drawing.Size(180, 13);
            this.lbl_sound_insulation.TabIndex = 28;
            this.lbl_sound_insulation.Text = "Sound insulation";
            // 
            // sound_insulation
            // 
            this.sound_insulation.Location = new System.Drawing.Point(510, 12);
            this.sound_insulation.Name = "sound_insulation";
            this.sound_insulation.Size = new System.Drawing.Size(180, 13);
            this.sound_insulation.TabIndex = 29;
            // 
            // lbl_bullet_resistance
            // 
            this.lbl_bullet_resistance.Location = new System.Drawing.Point(320, 32);
            this.lbl_bullet_resistance.Name = "lbl_bullet_resistance";
            this.lbl_bullet_resistance.Size = new System.Drawing.Size(180, 13);
            this.lbl_bullet_resistance.TabIndex = 30;
            this.lbl_bullet_resistance.Text = "Bullet resistance";
            // 
            // bullet_resistance
            // 
            this.bullet_resistance.Location = new System.Drawing.Point(510, 32);
            this.bullet_resistance.Name = "bullet_resistance";
            this.bullet_resistance.Size = new System.Drawing.Size(180, 13);
            this.bullet_resistance.TabIndex = 31;
            // 
            // lbl_burglar_resistance
            // 
            this.lbl_burglar_resistance.Location = new System.Drawing.Point(320, 52);
            this.lbl_burglar_resistance.Name = "lbl_burglar_resistance";
            this.lbl_burglar_resistance.Size = new System.Drawing.Size(180, 13);
            this.lbl_burglar_resistance.TabIndex = 32;
            this.lbl_burglar_resistance.Text = "Burglar resistance";
            // 
            // burglar_resistance
            // 
            this.burglar_resistance.Location = new System.Drawing.Point(510, 52);
            this.burglar_resistance.Name = "burglar_resistance";
            this.burglar_resistance.Size = new System.Drawing.Size(180, 13);
            this.burglar_resistance.TabIndex = 33;
            // 
            // lbl_explosion_resistance
            // 
            this.lbl_explosion_resistance.Location = new System.Drawing.Point(320, 72);
            this.lbl_explosion_resistance.Name = "lbl_explosion_resistance";
            this.lbl_explosion_resistance.Size = new System.Drawing.Size(180, 13);
            this.lbl_explosion_resistance.TabIndex = 34;
            this.lbl_explosion_resistance.Text = "Explosion resistance";
            // 
            // explosion_resistance
            // 
            this.explosion_resistance.Location = new System.Drawing.Point(510, 72);
            this.explosion_resistance.Name = "explosion_resistance";
            this.explosion_resistance.Size = new System.Drawing.Size(180, 13);
            this.explosion_resistance.TabIndex = 35;
            // 
            // lbl_external_fire_performance
            // 
            this.lbl_external_fire_performance.Location = new System.Drawing.Point(320, 92);
            this.lbl_external_fire_performance.Name = "lbl_external_fire_performance";
            this.lbl_external_fire_performance.Size = new System.Drawing.Size(180, 13);
            this.lbl_external_fire_performance.TabIndex = 36;
            this.lbl_external_fire_performance.Text = "External fire performance";
            // 
            // external_fire_performance
            // 
            this.external_fire_performance.Location = new System.Drawing.Point(510, 92);
            this.external_fire_performance.Name = "external_fire_performance";
            this.external_fire_performance.Size = new System.Drawing.Size(180, 13);
            this.external_fire_performance.TabIndex = 37;
            // 
            // lbl_load_resistance
            // 
            this.lbl_load_resistance.Location = new System.Drawing.Point(320, 112);
            this.lbl_load_resistance.Name = "lbl_load_resistance";
            this.lbl_load_resistance.Size = new System.Drawing.Size(180, 13);
            this.lbl_load_resistance.TabIndex = 38;
            this.lbl_load_resistance.Text = "Load resistance";
            // 
            // load_resistance
            // 
            this.load_resistance.Location = new System.Drawing.Point(510, 112);
            this.load_resistance.Name = "load_resistance";
            this.load_resistance.Size = new System.Drawing.Size(180, 13);
            this.load_resistance.TabIndex = 39;
            // 
            // lbl_pendulum_body_impact_resistance
            // 
            this.lbl_pendulum_body_impact_resistance.Location = new System.Drawing.Point(320, 132);
            this.lbl_pendulum_body_impact_resistance.Name = "lbl_pendulum_body_impact_resistance";
            this.lbl_pendulum_body_impact_resistance.Size = new System.Drawing.Size(180, 13);
            this.lbl_pendulum_body_impact_resistance.TabIndex = 40;
            this.lbl_pendulum_body_impact_resistance.Text = "Pendulum body impact";
            // 
            // pendulum_body_impact_resistance
            // 
            this.pendulum_body_impact_resistance.Location = new System.Drawing.Point(510, 132);
            this.pendulum_body_impact_resistance.Name = "pendulum_body_impact_resistance";
            this.pendulum_body_impact_resistance.Size = new System.Drawing.Size(180, 13);
            this.pendulum_body_impact_resistance.TabIndex = 41;
            // 
            // lbl_reaction_to_fire
            // 
            this.lbl_reaction_to_fire.Location = new System.Drawing.Point(320, 152);
            this.lbl_reaction_to_fire.Name = "lbl_reaction_to_fire";
            this.lbl_reaction_to_fire.Size = new System.Drawing.Size(180, 13);
            this.lbl_reaction_to_fire.TabIndex = 42;
            this.lbl_reaction_to_fire.Text = "Reaction to fire";
            // 
            // reaction_to_fire
            // 
            this.reaction_to_fire.Location = new System.Drawing.Point(510, 152);
            this.reaction_to_fire.Name = "reaction_to_fire";
            this.reaction_to_fire.Size = new System.Drawing.Size(180, 13);
            this.reaction_to_fire.TabIndex = 43;
            // 
            // lbl_resistance_to_fire
            // 
            this.lbl_resistance_to_fire.Location = new System.Drawing.Point(320, 172);
            this.lbl_resistance_to_fire.Name = "lbl_resistance_to_fire";
            this.lbl_resistance_to_fire.Size = new System.Drawing.Size(180, 13);
            this.lbl_resistance_to_fire.TabIndex = 44;
            this.lbl_resistance_to_fire.Text = "Resistance to fire";
            // 
            // resistance_to_fire
            // 
            this.resistance_to_fire.Location = new System.Drawing.Point(510, 172);
            this.resistance_to_fire.Name = "resistance_to_fire";
            this.resistance_to_fire.Size = new System.Drawing.Size(180, 13);
            this.resistance_to_fire.TabIndex = 45;
            // 
            // lbl_temperature_change_differential_resistance
            // 
            this.lbl_temperature_change_differential_resistance.Location = new System.Drawing.Point(320, 192);
            this.lbl_temperature_change_differential_resistance.Name = "lbl_temperature_change_differential_resistance";
            this.lbl_temperature_change_differential_resistance.Size = new System.Drawing.Size(180, 13);
            this.lbl_temperature_change_differential_resistance.TabIndex = 46;
            this.lbl_temperature_change_differential_resistance.Text = "Temperature change resistance";
            // 
            // temperature_change_differential_resistance
            // 
            this.temperature_change_differential_resistance.Location = new System.Drawing.Point(510, 192);
            this.temperature_change_differential_resistance.Name = "temperature_change_differential_resistance";
            this.temperature_change_differential_resistance.Size = new System.Drawing.Size(180, 13);
            this.temperature_change_differential_resistance.TabIndex = 47;
            // 
            // lbl_thickness
            // 
            this.lbl_thickness.Location = new System.Drawing.Point(320, 212);
            this.lbl_thickness.Name = "lbl_thickness";
            this.lbl_thickness.Size = new System.Drawing.Size(180, 13);
            this.lbl_thickness.TabIndex = 48;
            this.lbl_thickness.Text = "Thickness (mm)";
            // 
            // thickness
            // 
            this.thickness.Location = new System.Drawing.Point(510, 212);
            this.thickness.Name = "thickness";
            this.thickness.Size = new System.Drawing.Size(180, 13);
            this.thickness.TabIndex = 49;
            // 
            // lbl_weight
            // 
            this.lbl_weight.Location = new System.Drawing.Point(320, 232);
            this.lbl_weight.Name = "lbl_weight";
            this.lbl_weight.Size = new System.Drawing.Size(180, 13);
            this.lbl_weight.TabIndex = 50;
            this.lbl_weight.Text = "Weight (kg/m²)";
            // 
            // weight
            // 
            this.weight.Location = new System.Drawing.Point(510, 232);
            this.weight.Name = "weight";
            this.weight.Size = new System.Drawing.Size(180, 13);
            this.weight.TabIndex = 51;
            // 
            // top_left
            // 
            this.top_left.Location = new System.Drawing.Point(0, 40);
            this.top_left.Name = "top_left";
            this.top_left.Size = new System.Drawing.Size(60, 13);
            this.top_left.TabIndex = 52;
            this.top_left.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // arrow_light
            // 
            this.arrow_light.Location = new System.Drawing.Point(0, 60);
            this.arrow_light.Name = "arrow_light";
            this.arrow_light.Size = new System.Drawing.Size(60, 13);
            this.arrow_light.TabIndex = 53;
            this.arrow_light.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.arrow_light.Text = "light";
            // 
            // bot_left
            // 
            this.bot_left.Location = new System.Drawing.Point(0, 130);
            this.bot_left.Name = "bot_left";
            this.bot_left.Size = new System.Drawing.Size(60, 13);
            this.bot_left.TabIndex = 54;
            this.bot_left.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // arrow_energy
            // 
            this.arrow_energy.Location = new System.Drawing.Point(0, 150);
            this.arrow_energy.Name = "arrow_energy";
            this.arrow_energy.Size = new System.Drawing.Size(60, 13);
            this.arrow_energy.TabIndex = 55;
            this.arrow_energy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.arrow_energy.Text = "energy";
            // 
            // top_right
            // 
            this.top_right.Location = new System.Drawing.Point(0, 40);
            this.top_right.Name = "top_right";
            this.top_right.Size = new System.Drawing.Size(60, 13);
            this.top_right.TabIndex = 56;
            this.top_right.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // bot_right
            // 
            this.bot_right.Location = new System.Drawing.Point(0, 130);
            this.bot_right.Name = "bot_right";
            this.bot_right.Size = new System.Drawing.Size(60, 13);
            this.bot_right.TabIndex = 57;
            this.bot_right.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // container
            // 
            this.container.Location = new System.Drawing.Point(0, 10);
            this.container.Name = "container";
            this.container.Size = new System.Drawing.Size(0, 200);
            this.container.TabIndex = 58;
            // 
            // outer
            // 
            this.outer.Controls.Add(this.top_left);
            this.outer.Controls.Add(this.arrow_light);
            this.outer.Controls.Add(this.bot_left);
            this.outer.Controls.Add(this.arrow_energy);
            this.outer.Controls.Add(this.top_right);
            this.outer.Controls.Add(this.bot_right);
            this.outer.Controls.Add(this.container);
            this.outer.Location = new System.Drawing.Point(12, 300);
            this.outer.Name = "outer";
            this.outer.Size = new System.Drawing.Size(836, 220);
            this.outer.TabIndex = 59;
            // 
            // warning
            // 
            this.warning.Location = new System.Drawing.Point(12, 526);
            this.warning.Name = "warning";
            this.warning.Size = new System.Drawing.Size(836, 13);
            this.warning.TabIndex = 60;
            this.warning.ForeColor = System.Drawing.Color.Red;
            // 
            // comment
            // 
            this.comment.Location = new System.Drawing.Point(12, 546);
            this.comment.Name = "comment";
            this.comment.Size = new System.Drawing.Size(836, 13);
            this.comment.TabIndex = 61;
            // 
            // btn_noise_control
            // 
            this.btn_noise_control.Location = new System.Drawing.Point(12, 570);
            this.btn_noise_control.Name = "btn_noise_control";
            this.btn_noise_control.Size = new System.Drawing.Size(100, 23);
            this.btn_noise_control.TabIndex = 62;
            this.btn_noise_control.Text = "Noise control";
            this.btn_noise_control.UseVisualStyleBackColor = true;
            this.btn_noise_control.Click += new System.EventHandler(this.btn_noise_control_Click);
            // 
            // btn_saved_signatures
            // 
            this.btn_saved_signatures.Location = new System.Drawing.Point(122, 570);
            this.btn_saved_signatures.Name = "btn_saved_signatures";
            this.btn_saved_signatures.Size = new System.Drawing.Size(100, 23);
            this.btn_saved_signatures.TabIndex = 63;
            this.btn_saved_signatures.Text = "Saved units";
            this.btn_saved_signatures.UseVisualStyleBackColor = true;
            this.btn_saved_signatures.Click += new System.EventHandler(this.btn_saved_signatures_Click);
            // 
            // btn_save
            // 
            this.btn_save.Location = new System.Drawing.Point(232, 570);
            this.btn_save.Name = "btn_save";
            this.btn_save.Size = new System.Drawing.Size(100, 23);
            this.btn_save.TabIndex = 64;
            this.btn_save.Text = "Save unit";
            this.btn_save.UseVisualStyleBackColor = true;
            this.btn_save.Click += new System.EventHandler(this.btn_save_Click);
            // 
            // btn_comment
            // 
            this.btn_comment.Location = new System.Drawing.Point(342, 570);
            this.btn_comment.Name = "btn_comment";
            this.btn_comment.Size = new System.Drawing.Size(100, 23);
            this.btn_comment.TabIndex = 65;
            this.btn_comment.Text = "Comment";
            this.btn_comment.UseVisualStyleBackColor = true;
            this.btn_comment.Click += new System.EventHandler(this.btn_comment_Click);
            // 
            // Main
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(860, 605);
            this.Controls.Add(this.btn_comment);
            this.Controls.Add(this.btn_save);
            this.Controls.Add(this.btn_saved_signatures);
            this.Controls.Add(this.btn_noise_control);
            this.Controls.Add(this.comment);
            this.Controls.Add(this.warning);
            this.Controls.Add(this.outer);
            this.Controls.Add(this.weight);
            this.Controls.Add(this.lbl_weight);
            this.Controls.Add(this.thickness);
            this.Controls.Add(this.lbl_thickness);
            this.Controls.Add(this.temperature_change_differential_resistance);
            this.Controls.Add(this.lbl_temperature_change_differential_resistance);
            this.Controls.Add(this.resistance_to_fire);
            this.Controls.Add(this.lbl_resistance_to_fire);
            this.Controls.Add(this.reaction_to_fire);
            this.Controls.Add(this.lbl_reaction_to_fire);
            this.Controls.Add(this.pendulum_body_impact_resistance);
            this.Controls.Add(this.lbl_pendulum_body_impact_resistance);
            this.Controls.Add(this.load_resistance);
            this.Controls.Add(this.lbl_load_resistance);
            this.Controls.Add(this.external_fire_performance);
            this.Controls.Add(this.lbl_external_fire_performance);
            this.Controls.Add(this.explosion_resistance);
            this.Controls.Add(this.lbl_explosion_resistance);
            this.Controls.Add(this.burglar_resistance);
            this.Controls.Add(this.lbl_burglar_resistance);
            this.Controls.Add(this.bullet_resistance);
            this.Controls.Add(this.lbl_bullet_resistance);
            this.Controls.Add(this.sound_insulation);
            this.Controls.Add(this.lbl_sound_insulation);
            this.Controls.Add(this.performance_code);
            this.Controls.Add(this.lbl_performance_code);
            this.Controls.Add(this.product_code);
            this.Controls.Add(this.lbl_product_code);
            this.Controls.Add(this.rs);
            this.Controls.Add(this.lbl_rs);
            this.Controls.Add(this.s_sc);
            this.Controls.Add(this.lbl_s_sc);
            this.Controls.Add(this.t_sc);
            this.Controls.Add(this.lbl_t_sc);
            this.Controls.Add(this.g);
            this.Controls.Add(this.lbl_g);
            this.Controls.Add(this.ea);
            this.Controls.Add(this.lbl_ea);
            this.Controls.Add(this.er);
            this.Controls.Add(this.lbl_er);
            this.Controls.Add(this.et);
            this.Controls.Add(this.lbl_et);
            this.Controls.Add(this.lr_in);
            this.Controls.Add(this.lbl_lr_in);
            this.Controls.Add(this.lr_out);
            this.Controls.Add(this.lbl_lr_out);
            this.Controls.Add(this.lt);
            this.Controls.Add(this.lbl_lt);
            this.Controls.Add(this.uv);
            this.Controls.Add(this.lbl_uv);
            this.Controls.Add(this.u);
            this.Controls.Add(this.lbl_u);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Main";
            this.Text = "SpectrumOffline";
            this.outer.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label lbl_u;
        private System.Windows.Forms.Label u;
        private System.Windows.Forms.Label lbl_uv;
        private System.Windows.Forms.Label uv;
        private System.Windows.Forms.Label lbl_lt;
        private System.Windows.Forms.Label lt;
        private System.Windows.Forms.Label lbl_lr_out;
        private System.Windows.Forms.Label lr_out;
        private System.Windows.Forms.Label lbl_lr_in;
        private System.Windows.Forms.Label lr_in;
        private System.Windows.Forms.Label lbl_et;
        private System.Windows.Forms.Label et;
        private System.Windows.Forms.Label lbl_er;
        private System.Windows.Forms.Label er;
        private System.Windows.Forms.Label lbl_ea;
        private System.Windows.Forms.Label ea;
        private System.Windows.Forms.Label lbl_g;
        private System.Windows.Forms.Label g;
        private System.Windows.Forms.Label lbl_t_sc;
        private System.Windows.Forms.Label t_sc;
        private System.Windows.Forms.Label lbl_s_sc;
        private System.Windows.Forms.Label s_sc;
        private System.Windows.Forms.Label lbl_rs;
        private System.Windows.Forms.Label rs;
        private System.Windows.Forms.Label lbl_product_code;
        private System.Windows.Forms.Label product_code;
        private System.Windows.Forms.Label lbl_performance_code;
        private System.Windows.Forms.Label performance_code;
        private System.Windows.Forms.Label lbl_sound_insulation;
        private System.Windows.Forms.Label sound_insulation;
        private System.Windows.Forms.Label lbl_bullet_resistance;
        private System.Windows.Forms.Label bullet_resistance;
        private System.Windows.Forms.Label lbl_burglar_resistance;
        private System.Windows.Forms.Label burglar_resistance;
        private System.Windows.Forms.Label lbl_explosion_resistance;
        private System.Windows.Forms.Label explosion_resistance;
        private System.Windows.Forms.Label lbl_external_fire_performance;
        private System.Windows.Forms.Label external_fire_performance;
        private System.Windows.Forms.Label lbl_load_resistance;
        private System.Windows.Forms.Label load_resistance;
        private System.Windows.Forms.Label lbl_pendulum_body_impact_resistance;
        private System.Windows.Forms.Label pendulum_body_impact_resistance;
        private System.Windows.Forms.Label lbl_reaction_to_fire;
        private System.Windows.Forms.Label reaction_to_fire;
        private System.Windows.Forms.Label lbl_resistance_to_fire;
        private System.Windows.Forms.Label resistance_to_fire;
        private System.Windows.Forms.Label lbl_temperature_change_differential_resistance;
        private System.Windows.Forms.Label temperature_change_differential_resistance;
        private System.Windows.Forms.Label lbl_thickness;
        private System.Windows.Forms.Label thickness;
        private System.Windows.Forms.Label lbl_weight;
        private System.Windows.Forms.Label weight;
        private System.Windows.Forms.Label top_left;
        private System.Windows.Forms.Label arrow_light;
        private System.Windows.Forms.Label bot_left;
        private System.Windows.Forms.Label arrow_energy;
        private System.Windows.Forms.Label top_right;
        private System.Windows.Forms.Label bot_right;
        private System.Windows.Forms.Panel container;
        private System.Windows.Forms.Panel outer;
        private System.Windows.Forms.Label warning;
        private System.Windows.Forms.Label comment;
        private System.Windows.Forms.Button btn_noise_control;
        private System.Windows.Forms.Button btn_saved_signatures;
        private System.Windows.Forms.Button btn_save;
        private System.Windows.Forms.Button btn_comment;
    }
}
